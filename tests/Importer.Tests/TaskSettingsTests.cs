using System;
using System.Data;
using System.IO;
using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Windows.Application.Logging;
using Xunit;

namespace Importer.Tests
{
    /// <summary>
    /// The importer task's settings as the wizard saves them and the runner reads them back: the ground of
    /// every job.
    /// </summary>
    public class TaskSettingsTests : IDisposable
    {
        private readonly string _folder;

        public TaskSettingsTests()
        {
            _folder = Path.Combine(Path.GetTempPath(), "importer_task_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_folder);
            // The schedule stand-in keeps its jobs in this folder.
            Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, _folder);
            // The program opens its error log at start; the item list writes the rows it can't read to it.
            ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = _folder;
        }

        public void Dispose()
        {
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter);
            ErrorLog.ActiveErrorLogWriter = null;
            Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, null);
            try { Directory.Delete(_folder, true); } catch { }
        }

        /// <summary>
        /// A new task as the wizard starts it: no name yet, so nothing is read; named and placed before saving.
        /// </summary>
        private TaskSettings NewTask(string name)
        {
            var settings = new TaskSettings("", TaskTypes.SharepointOnlineImport);
            settings.TaskName = name;
            settings.TaskSettingsPath = _folder;
            return settings;
        }

        [Fact]
        public void SavedSettingsAreReadBackByTheNextRun()
        {
            var settings = NewTask("Import1");
            settings.Metadata.FileContentTypeOption = ContentTypeOptions.Specified;
            settings.Metadata.FileContentType = "Invoice";
            settings.SourceMoveItem.MoveOption = SourceMoveItem.MoveOptions.MoveAllFiles;
            settings.SourceMoveItem.TargetLocation = @"C:\Done";
            settings.Description = "Quarterly reports";
            settings.IncrementalMigrationDetails.PerformIncrementalMigration = true;
            settings.IncrementalMigrationDetails.ChangedType = IncrementalMigrationDetails.ChangedTypes.LastNDays;
            settings.IncrementalMigrationDetails.NDays = "10";
            // The file and folder rules and the content types the runner reads are kept apart.
            settings.Rule.FileRuleQuery = "Extension = 'pdf'";
            settings.FolderRule.FolderRuleQuery = "Level < 3";
            settings.DocumentContentType.Source = "Report";
            settings.FolderContentType.Source = "Project folder";
            // The permission mapping the permission steps read.
            settings.PermissionsMappingOptions.UserTemplateName = "Staff";
            settings.PermissionsMappingOptions.NTFSPermissionsMappingOptions = Pelvera.Dockit.NTFSMappingOptions.AssignFromMapping;
            settings.PermissionsMappingOptions.PermissionsExistingOptions = Pelvera.Dockit.PermissionsExistingOptions.Merge;
            Assert.True(settings.Save(true));

            var read = new TaskSettings("Import1", TaskTypes.SharepointOnlineImport, _folder);
            Assert.Equal(ContentTypeOptions.Specified, read.Metadata.FileContentTypeOption);
            Assert.Equal("Invoice", read.Metadata.FileContentType);
            Assert.Equal(SourceMoveItem.MoveOptions.MoveAllFiles, read.SourceMoveItem.MoveOption);
            Assert.Equal(@"C:\Done", read.SourceMoveItem.TargetLocation);
            Assert.Equal("Quarterly reports", read.Description);
            Assert.True(read.IncrementalMigrationDetails.PerformIncrementalMigration);
            Assert.Equal(IncrementalMigrationDetails.ChangedTypes.LastNDays, read.IncrementalMigrationDetails.ChangedType);
            Assert.Equal("10", read.IncrementalMigrationDetails.NDays);
            Assert.Equal("Extension = 'pdf'", read.Rule.FileRuleQuery);
            Assert.Equal("Level < 3", read.FolderRule.FolderRuleQuery);
            Assert.Equal("Report", read.DocumentContentType.Source);
            Assert.Equal("Project folder", read.FolderContentType.Source);
            Assert.Equal("Staff", read.PermissionsMappingOptions.UserTemplateName);
            Assert.Equal(Pelvera.Dockit.NTFSMappingOptions.AssignFromMapping, read.PermissionsMappingOptions.NTFSPermissionsMappingOptions);
            Assert.Equal(Pelvera.Dockit.PermissionsExistingOptions.Merge, read.PermissionsMappingOptions.PermissionsExistingOptions);
        }

        [Fact]
        public void DefaultChoicesAreNotWrittenAndReadBackAsDefaults()
        {
            var settings = NewTask("Import2");
            settings.Metadata.FileContentTypeOption = ContentTypeOptions.UseDefault;
            settings.Save(true);

            var read = new TaskSettings("Import2", TaskTypes.SharepointOnlineImport, _folder);
            Assert.Equal(ContentTypeOptions.UseDefault, read.Metadata.FileContentTypeOption);
            Assert.Equal(SourceMoveItem.MoveOptions.None, read.SourceMoveItem.MoveOption);
            Assert.False(read.IncrementalMigrationDetails.PerformIncrementalMigration);
        }

        /// <summary>
        /// A batch import names its items in a CSV list of paths: the task read back takes its items from that list,
        /// read through the task as its own page reader.
        /// </summary>
        [Fact]
        public void BatchTaskTakesItsItemsFromTheCsvListOfPaths()
        {
            string batchFile = Path.Combine(_folder, "batch.csv");
            File.WriteAllText(batchFile, "Source Path,Destination Path\r\n" +
                "\"C:\\Share\\Reports, 2024\",http://127.0.0.1/sites/docs/Shared Documents\r\n" +
                "C:\\Share\\Plans,http://127.0.0.1/sites/docs/Shared Documents/Plans\r\n");
            var settings = NewTask("Batch1");
            settings.BatchFile.BatchFileName = batchFile;
            Assert.True(settings.Save(true));

            var read = new TaskSettings("Batch1", TaskTypes.SharepointOnlineImport, _folder);
            DataRow[] items = read.ItemsToImport.ContentTable.Select();
            Assert.Equal(2, items.Length);
            Assert.Equal(@"C:\Share\Reports, 2024", items[0][Res.COL_SOURCE_PATH]);
            Assert.Equal("http://127.0.0.1/sites/docs/Shared Documents", items[0][Res.COL_DESTINATION_PATH]);
            Assert.Equal(@"C:\Share\Plans", items[1][Res.COL_SOURCE_PATH]);
            Assert.Equal("http://127.0.0.1/sites/docs/Shared Documents/Plans", items[1][Res.COL_DESTINATION_PATH]);
        }

        /// <summary>
        /// A SharePoint task's item list as Save writes it (twelve fields: personal site, list id and title last) is read
        /// back as it was saved.
        /// </summary>
        [Fact]
        public void SharePointItemListIsReadBackAsSaved()
        {
            string file = Path.Combine(_folder, "items.csv");
            ItemsToImport saved = new TaskSettings("", Res.TASK_SHAREPOINT1013).ItemsToImport;
            long size;
            saved.Add(null, _folder, "http://site/Shared Documents", true, "True", Res.TRAVERSAL_NONE, "Folder", out size, "{list-id}", "Documents", "http://site/personal/user");
            saved.ContentFileName = file;
            saved.Save();

            ItemsToImport read = new TaskSettings("", Res.TASK_SHAREPOINT1013).ItemsToImport;
            read.ContentFileName = file;
            Assert.True(read.Read());
            DataRow row = read.ContentTable.Rows[0];
            Assert.Equal("http://site/personal/user", row[Res.COL_PERSONAL_SITE]);
            Assert.Equal("{list-id}", row[Res.COL_LIST_ID]);
            Assert.Equal("Documents", row[Res.COL_LIST_TITLE]);
        }

        /// <summary>
        /// A re-import takes its entries from the task's re-import item list and, entry by entry, the items and
        /// results of the earlier run's activity log (read in ascending entry order).
        /// </summary>
        [Fact]
        public void ReimportReadsItsEntriesAndEachEntrysEarlierResults()
        {
            var settings = NewTask("Reimport1");
            Assert.True(settings.Save(true));
            File.WriteAllText(settings.TaskSettingsReimportCSVFile, "Include,Index,Source,Destination,Version,Action,Remarks,Status,Mode,Folders,Files,Size\r\n" +
                "True,1,C:\\Share\\A,http://127.0.0.1/sites/docs/Shared Documents,,,,,,2,5,1024\r\n" +
                "False,3,C:\\Share\\B,http://127.0.0.1/sites/docs/Shared Documents,,,,,,0,1,10\r\n");
            string activityLog = Path.Combine(_folder, "activitylog.txt");
            File.WriteAllText(activityLog, "SourceIndex,Source,ActionResult\r\n" +
                "1,C:\\Share\\A\\a.txt,1\r\n1,C:\\Share\\A\\b.txt,0\r\n3,C:\\Share\\B\\c.txt,1\r\n");

            Assert.Equal(2, settings.GetReimportRowCount());
            Assert.Equal(new[] { "True", "2", "5", "1024" }, settings.ReimportCollection[1]);
            Assert.Equal(new[] { "False", "0", "1", "10" }, settings.ReimportCollection[3]);

            settings.InitializeReimportActivityReader(activityLog, TaskTypes.SharepointOnlineImport);
            var first = settings.GetReimportActivityDetails(1);
            Assert.Equal(2, first.Count);
            Assert.Equal(1, first[@"C:\Share\A\a.txt"]);
            Assert.Equal(0, first[@"C:\Share\A\b.txt"]);
            // The row of entry 3 ended the first read; it is handed back first on the next.
            var second = settings.GetReimportActivityDetails(3);
            Assert.Single(second);
            Assert.Equal(1, second[@"C:\Share\B\c.txt"]);
            settings.CloseReimportActivityReader();
        }
    }
}
