using System;
using System.IO;
using System.Xml.Linq;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
using Xunit;
using RunTaskResult = Pelvera.DocKIT.RunTaskResult;
using TaskManager = Pelvera.DMS.TaskManager;

namespace Importer.Tests
{
    /// <summary>
    /// Job 7: validating a task (027 TaskProgressForm's check run: the activity log opened, then ValidateTaskSettings)
    /// counts and sizes its source – the run's statistics – and imports nothing.
    /// </summary>
    public class InventoryRunTests : IDisposable
    {
        private readonly ImporterSite _site = new ImporterSite();

        public void Dispose()
        {
            _site.Dispose();
        }

        [Fact]
        public void ValidationCountsAndSizesTheSourceWithoutImporting()
        {
            string source = Path.Combine(_site.Source, "Projects");
            Directory.CreateDirectory(Path.Combine(source, "A", "B"));
            File.WriteAllBytes(Path.Combine(source, "top.txt"), new byte[2048]);
            File.WriteAllBytes(Path.Combine(source, "A", "B", "deep.txt"), new byte[1024]);
            TaskSettings task = _site.NewTask("Validate1", TaskTypeValue.DocumentMigration);
            Assert.True(task.Save(true));
            ImporterSite.WriteEntries(task.TaskSettingsCSVFile, new[] { source, _site.LibraryFullUrl });

            TaskRunner runner = _site.Runner("Validate1", TaskTypeValue.DocumentMigration);
            Assert.True(runner.CreateTaskActivityPersistance(_site.LogFolder));
            Assert.Equal(RunTaskResult.Completed, runner.ValidateTaskSettings(task));

            // The library's source totals: 2 files, 2 folders (A, A/B), 3 KB.
            XElement library = XElement.Load(Path.Combine(TaskManager.TaskHistoryFolderPath, "Validate1", "TaskStatus.xml")).Element("Library");
            Assert.Equal(new[] { "2", "2", "3" }, new[] { (string)library.Attribute("TotalFile"), (string)library.Attribute("TotalFolder"), (string)library.Attribute("TotalSize") });
            Assert.False(_site.FolderExists(ImporterSite.LibraryUrl + "/Projects"));
            Assert.Null(_site.FileText(ImporterSite.LibraryUrl + "/Projects/top.txt"));
        }
    }
}

