using System;
using System.IO;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
using Xunit;
using File = System.IO.File;
using RunTaskResult = Pelvera.DocKIT.RunTaskResult;

namespace Importer.Tests
{
    /// <summary>
    /// Job 5: a re-import runs the entries of the task's re-import list and, inside them, only the items that the
    /// earlier run's activity log shows as failed: an item that succeeded is not imported again.
    /// </summary>
    public class ReimportRunTests : IDisposable
    {
        private readonly ImporterSite _site = new ImporterSite();

        public void Dispose()
        {
            _site.Dispose();
        }

        [Fact]
        public void ReimportImportsOnlyTheItemsThatFailedInTheEarlierRun()
        {
            string done = _site.SourceFile("A/done.txt", "imported before");
            string failed = _site.SourceFile("A/failed.txt", "retry me");
            TaskSettings task = _site.NewTask("Reimport1", TaskTypeValue.DocumentMigration);
            Assert.True(task.Save(true));
            // What the re-import filter leaves in the task's folder: the entries to run again (included, entry index,
            // source, destination … folders, files, size), and the earlier run's activity of their items.
            File.WriteAllText(task.TaskSettingsReimportCSVFile,
                "Include,Index," + StringResource.SourcePathColumnName + "," + StringResource.DestinationUrlColumnName + ",Part,Size,Mode,Attributes,Created,Folders,Files,TotalSize\r\n" +
                "True,1,\"" + Path.Combine(_site.Source, "A") + "\",\"" + _site.LibraryFullUrl + "\",,,,,,0,2,1\r\n");
            File.WriteAllText(Path.Combine(task.TaskSettingsFolderPath, "ReimportActivity.csv"),
                "SourceIndex,Source,ActionResult\r\n1,\"" + done + "\",1\r\n1,\"" + failed + "\",-2\r\n");

            Assert.Equal(RunTaskResult.Completed, _site.Run("Reimport1", TaskTypeValue.DocumentMigration, isReimport: true));

            Assert.Equal("retry me", _site.FileText(ImporterSite.LibraryUrl + "/failed.txt"));
            Assert.Null(_site.FileText(ImporterSite.LibraryUrl + "/done.txt"));
        }
    }
}
