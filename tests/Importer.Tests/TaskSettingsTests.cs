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
    }
}
