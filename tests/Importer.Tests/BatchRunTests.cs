using System;
using System.Data;
using System.IO;
using System.Linq;
using DocumentTools;
using Microsoft.SharePoint.Client.StandIn;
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

        /// <summary>
        /// An entry for a folder of another library whose name starts with the first entry's library name is not put
        /// into the first library (the runner's kept connection is not reused for it).
        /// </summary>
        [Fact]
        public void EntryForAFolderOfASiblingLibraryIsNotImportedIntoTheFirstLibrary()
        {
            SiteStore.CreateList(SiteStore.EnsureWeb(_site.SiteUrl, "Importer", "TEST\\admin"), ImporterSite.LibraryTitle + "2", 101);
            string plan = _site.SourceFile("plans/plan.txt", "the plan");
            string notes = _site.SourceFile("notes/notes.txt", "some notes");
            string batch = Path.Combine(_site.Root, "batch.csv");
            ImporterSite.WriteEntries(batch, new[] { plan, _site.LibraryFullUrl }, new[] { notes, _site.LibraryFullUrl + "2/Sub" });
            TaskSettings task = _site.NewTask("Sibling1", TaskTypeValue.ContentImport);
            task.BatchFile.BatchFileName = batch;
            Assert.True(task.Save(true));

            _site.Run("Sibling1", TaskTypeValue.ContentImport);

            Assert.Equal("the plan", _site.FileText(ImporterSite.LibraryUrl + "/plan.txt"));
            Assert.False(_site.FolderExists(ImporterSite.LibraryUrl + "/2"));
            Assert.Null(_site.FileText(ImporterSite.LibraryUrl + "/2/Sub/notes.txt"));
        }

        /// <summary>
        /// "Create a new file" with no prefix or suffix text: the file the library holds already can't be given another
        /// name, so the run skips it and ends.
        /// </summary>
        [Fact]
        public void CreateNewFileWithoutRenameTextsSkipsTheExistingFile()
        {
            string plan = _site.SourceFile("plan.txt", "the new plan");
            _site.UploadFile("plan.txt", "the plan");
            string batch = Path.Combine(_site.Root, "batch.csv");
            ImporterSite.WriteEntries(batch, new[] { plan, _site.LibraryFullUrl });
            TaskSettings task = _site.NewTask("NewFile1", TaskTypeValue.ContentImport);
            task.BatchFile.BatchFileName = batch;
            task.FileOptions.Option = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.CreateNewFile;
            Assert.True(task.Save(true));

            var run = System.Threading.Tasks.Task.Run(() => _site.Run("NewFile1", TaskTypeValue.ContentImport));
            Assert.True(run.Wait(TimeSpan.FromMinutes(1)));
            Assert.Equal("the plan", _site.FileText(ImporterSite.LibraryUrl + "/plan.txt"));
        }

        /// <summary>
        /// The run's activity log (TaskActivity.jet), read as the results viewer reads it (020's MetadataFileHelper): each
        /// row's values stand in its header's columns, the logging time, the entry's number, its source and destination.
        /// </summary>
        [Fact]
        public void ImportRunLogsEachEntryInTheActivityLogHeadersColumns()
        {
            string plan = _site.SourceFile("plans/plan.txt", "the plan");
            string batch = Path.Combine(_site.Root, "batch.csv");
            ImporterSite.WriteEntries(batch, new[] { plan, _site.LibraryFullUrl });
            TaskSettings task = _site.NewTask("Logged1", TaskTypeValue.ContentImport);
            task.BatchFile.BatchFileName = batch;
            Assert.True(task.Save(true));
            Assert.Equal(RunTaskResult.Completed, _site.Run("Logged1", TaskTypeValue.ContentImport));

            MetadataFileHelper.LoadMetadataTable(Path.Combine(_site.LogFolder, "TaskActivity.jet"), string.Empty, true);
            MetadataFileHelper.LoadMetadataPage(0, (int)MetadataFileHelper.RowCount);
            DataRow row = MetadataFileHelper.GetMetadataTable().Rows.Cast<DataRow>().Single(r => (string)r["SourcePath"] == plan);
            Assert.Equal(ImporterSite.LibraryTitle + "/plan.txt", (string)row["DestinationPath"]);
            Assert.True(DateTime.TryParse((string)row["LoggingTime"], out _));
            Assert.True(int.TryParse((string)row["SN"], out _));
            Assert.Equal("FileVersion", row.Table.Columns[row.Table.Columns.Count - 1].ColumnName);
        }
    }
}
