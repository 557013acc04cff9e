using System;
using System.IO;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
using Xunit;
using RunTaskResult = Pelvera.DocKIT.RunTaskResult;

namespace Importer.Tests
{
    /// <summary>Job 3: a batch import takes its entries from the user's CSV list of paths, each to its own destination.</summary>
    public class BatchRunTests : IDisposable
    {
        private readonly ImporterSite _site = new ImporterSite();

        public void Dispose()
        {
            _site.Dispose();
        }

        [Fact]
        public void BatchImportTakesEachEntryOfTheCsvListToItsDestination()
        {
            string plan = _site.SourceFile("plans/plan.txt", "the plan");
            string notes = _site.SourceFile("notes/notes.txt", "some notes");
            string batch = Path.Combine(_site.Root, "batch.csv");
            ImporterSite.WriteEntries(batch, new[] { plan, _site.LibraryFullUrl + "/Plans" }, new[] { notes, _site.LibraryFullUrl });
            TaskSettings task = _site.NewTask("Batch1", TaskTypeValue.ContentImport);
            task.BatchFile.BatchFileName = batch;
            Assert.True(task.Save(true));

            Assert.Equal(RunTaskResult.Completed, _site.Run("Batch1", TaskTypeValue.ContentImport));

            Assert.Equal("the plan", _site.FileText(ImporterSite.LibraryUrl + "/Plans/plan.txt"));
            Assert.Equal("some notes", _site.FileText(ImporterSite.LibraryUrl + "/notes.txt"));
        }
    }
}
