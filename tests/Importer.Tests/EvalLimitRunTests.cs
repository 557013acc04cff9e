using System;
using System.IO;
using System.Linq;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.Windows.Application.Usage;
using Xunit;
using RunTaskResult = Pelvera.DocKIT.RunTaskResult;

namespace Importer.Tests
{
    /// <summary>
    /// The evaluation gate of the importer's run (EvalRestrictor over the product's statistics): an evaluation copy
    /// whose data limit is passed stops its run, reports the limit, and imports no further file.
    /// </summary>
    public class EvalLimitRunTests : IDisposable
    {
        private readonly ImporterSite _site = new ImporterSite();

        public void Dispose()
        {
            _site.Dispose();
        }

        [Fact]
        public void EvaluationRunStopsOnceItsDataLimitIsPassed()
        {
            _site.SourceFile("Batch/first.txt", "first file");
            _site.SourceFile("Batch/second.txt", "second file");
            TaskSettings task = _site.NewTask("Eval1", TaskTypeValue.DocumentMigration);
            Assert.True(task.Save(true));
            ImporterSite.WriteEntries(task.TaskSettingsCSVFile, new[] { Path.Combine(_site.Source, "Batch"), _site.LibraryFullUrl });
            EvalTypeEnum licence = Product.EvalType;
            double limit = EvalRestrictor.MaximumAllowedFilesCount;
            try
            {
                // An evaluation copy whose limit (with its 5% tolerance) lies one byte above what the product has moved.
                Product.EvalType = EvalTypeEnum.Eval;
                ProductStatisticsManager.CreateInstance();
                double transferred = double.Parse(ProductStatisticsManager.ProductTotalDataTransferred) - ProductStatisticsManager.DataToExclude;
                EvalRestrictor.MaximumAllowedFilesCount = (transferred + 1) / 1073741824 / 1.05;

                Assert.Equal(RunTaskResult.ByEvalLimit, _site.Run("Eval1", TaskTypeValue.DocumentMigration));
            }
            finally
            {
                Product.EvalType = licence;
                EvalRestrictor.MaximumAllowedFilesCount = limit;
            }
            int imported = new[] { "first.txt", "second.txt" }.Count(name => _site.FileText(ImporterSite.LibraryUrl + "/" + name) != null);
            Assert.Equal(1, imported);
        }
    }
}
