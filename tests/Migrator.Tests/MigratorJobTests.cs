using System;
using System.Data;
using System.IO;
using System.Linq;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.ProcessManagement;
using Pelvera.XPlica.Exporting.Schema;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Xunit;

namespace Migrator.Tests
{
    public class MigratorJobTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "migrator-tests-" + Guid.NewGuid().ToString("N"));

        public MigratorJobTests()
        {
            Directory.CreateDirectory(folder);
            // Task settings read their schedule from the scheduler; its jobs stay in the test's folder.
            Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, folder);
            // The program opens its error log before any task runs; the engine's classes log through it.
            IErrorLogWriter writer = ErrorLog.CreateErrorLogWriter(LogFileType.Text);
            writer.ProductName = "Migrator";
            writer.ProductLongName = "Migrator Tests";
            writer.ProductVersion = "1.0";
            writer.ErrorLogPath = folder;
        }

        public void Dispose()
        {
            ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter);
            Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, null);
            Directory.Delete(folder, true);
        }

        // Job 5: a batch run reads one source/destination pair a row from its batch file.
        [Fact]
        public void BatchFileGivesOneSourceDestinationPairPerRow()
        {
            string batchFile = Path.Combine(folder, "batch.csv");
            File.WriteAllText(batchFile,
                ExportTable.SourcePath + "," + ExportTable.DestinationPath + "\r\n" +
                "http://127.0.0.1:8080/sites/a/Docs,http://127.0.0.1:8080/sites/b/Docs\r\n" +
                "http://127.0.0.1:8080/sites/a/Tasks,http://127.0.0.1:8080/sites/b/Tasks\r\n");
            TaskSettings settings = new TaskSettings();
            settings.TaskType = br.td();
            settings.BatchOptions.BatchFileName = batchFile;
            // The task settings read the batch file when its items are first asked for.
            ExportItemsDataFile items = settings.ExportItems;

            Assert.Equal(2, items.ContentTable.Rows.Count);
            Assert.Equal("http://127.0.0.1:8080/sites/b/Tasks", items.ContentTable.Rows[1][ExportTable.DestinationPath]);
        }

        // Job 5 from a workbook: the run counts the batch sheet's rows and reads it a row a page (TaskRunnerCore's
        // ExportItems.ReadPage, then Rows[0]): each row once and in order, the first included.
        [Fact]
        public void BatchWorkbookGivesEachRowOncePageByPage()
        {
            string batchFile = Path.Combine(folder, "batch.xlsx");
            DataTable sheet = new DataTable();
            sheet.Columns.Add("A");
            sheet.Columns.Add("B");
            sheet.Rows.Add(ExportTable.SourcePath, ExportTable.DestinationPath);
            foreach (string list in new[] { "Docs", "Tasks", "Links" })
                sheet.Rows.Add("http://127.0.0.1:8080/sites/a/" + list, "http://127.0.0.1:8080/sites/b/" + list);
            Pelvera.Windows.Application.Data.OpenXmlManager.Write(batchFile, "Lists", sheet);
            TaskSettings settings = new TaskSettings();
            settings.TaskType = br.td();
            settings.BatchOptions.BatchFileName = batchFile;
            settings.BatchOptions.BatchSheetName = "Lists";
            settings.Paginate = true;
            ExportItemsDataFile items = settings.ExportItems;

            var read = new System.Collections.Generic.List<object>();
            for (int row = 0; row < items.GetTotalRowCount(); row++)
            {
                items.ReadPage(row);
                read.Add(items.ContentTable.Rows[0][ExportTable.DestinationPath]);
            }

            Assert.Equal(new object[] { "http://127.0.0.1:8080/sites/b/Docs", "http://127.0.0.1:8080/sites/b/Tasks", "http://127.0.0.1:8080/sites/b/Links" }, read);
        }

        // Every run begins by loading its task by name, as the task monitor (042) does: what the wizard saved comes back.
        [Fact]
        public void SavedTaskIsLoadedBackByNameForItsRun()
        {
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", folder);
            try
            {
                TaskSettings settings = TaskSettings.CreateInstance("Lists", br.td());
                settings.SourceSite.URL = "http://127.0.0.1:8080/sites/a";
                settings.DestinationSite.URL = "http://127.0.0.1:8080/sites/b";
                // Saved as the wizard saves a new task (with schedule and rules); that save makes the task's folder.
                Assert.True(settings.Save(true, true, false));

                TaskSettings loaded = TaskSettings.GetTaskLevelSetting("Lists", br.td());

                Assert.Equal("Lists", loaded.TaskName);
                Assert.Equal(br.td(), loaded.TaskType);
                Assert.Equal("http://127.0.0.1:8080/sites/a", loaded.SourceSite.URL);
                Assert.Equal("http://127.0.0.1:8080/sites/b", loaded.DestinationSite.URL);
            }
            finally
            {
                Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", null);
            }
        }

        // Job 1's items: the wizard's task keeps its items in its items file, and the run (042) counts them and reads
        // them back one page a row (035's delimiter).
        [Fact]
        public void RunReadsBackEachRowOfTheSavedItemsFile()
        {
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", folder);
            try
            {
                TaskSettings settings = TaskSettings.CreateInstance("Items", XPlicaTaskType.ExportOperationViaCSV);
                Assert.True(settings.Save(true, true, false));
                foreach (string list in new[] { "Docs", "Tasks" })
                    settings.ExportItems.Add("http://127.0.0.1:8080/sites/a/" + list, "http://127.0.0.1:8080/sites/b/" + list, list,
                        "http://127.0.0.1:8080/sites/a/" + list, "File", "", 1, false, false, false, "SelectedItems", 101, "", false, "", "", "", "",
                        false, false, "", "", "");
                settings.ExportItems.Save();

                TaskSettings loaded = TaskSettings.GetTaskLevelSetting("Items", XPlicaTaskType.ExportOperationViaCSV);
                loaded.Paginate = true;
                ExportItemsDataFile items = loaded.ExportItems;

                Assert.Equal(2, items.GetTotalRowCount());
                items.ReadPage(1);
                Assert.Equal("http://127.0.0.1:8080/sites/b/Tasks", items.ContentTable.Rows[0][ExportTable.DestinationPath]);
                Assert.Equal("Tasks", items.ContentTable.Rows[0][ExportTable.SourceTitle]);
            }
            finally
            {
                Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", null);
            }
        }

        // A reopened task's items, read whole as 039's items dialog binds them: each saved row comes back, its ID
        // column left for the table to number (the file holds no ID).
        [Fact]
        public void ReopenedTaskReadsBackEachOfItsItemsWhole()
        {
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", folder);
            try
            {
                TaskSettings settings = TaskSettings.CreateInstance("Whole", XPlicaTaskType.ExportOperationViaCSV);
                Assert.True(settings.Save(true, true, false));
                foreach (string list in new[] { "Docs", "Tasks", "Links" })
                    settings.ExportItems.Add("http://127.0.0.1:8080/sites/a/" + list, "http://127.0.0.1:8080/sites/b/" + list, list,
                        "http://127.0.0.1:8080/sites/a/" + list, "File", "", 1, false, false, false, "SelectedItems", 101, "", false, "", "", "", "",
                        false, false, "", "", "");
                settings.ExportItems.Save();

                DataTable items = TaskSettings.GetTaskLevelSetting("Whole", XPlicaTaskType.ExportOperationViaCSV).ExportItems.ContentTable;

                Assert.Equal(new[] { "Docs", "Tasks", "Links" }, items.Rows.Cast<DataRow>().Select(r => (string)r[ExportTable.SourceTitle]).ToArray());
            }
            finally
            {
                Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", null);
            }
        }

        // The evaluation gate of the run loops: an evaluation edition whose export allowance can't be read has none left.
        [Fact]
        public void EvaluationEditionWithoutAllowanceIsOutsideTheLimit()
        {
            EvalTypeEnum edition = Product.EvalType;
            try
            {
                Product.EvalType = EvalTypeEnum.Eval;
                Assert.False(LicenseChecker.IsWithinLicenseLimit());
                Assert.False(LicenseManager.IsWithinEvaluationLimit());
            }
            finally
            {
                Product.EvalType = edition;
            }
        }

        // Job 7: the result sets of a run, read back the way 039's activity viewer reads them.
        [Fact]
        public void ActivityViewerReadsTheRunsResultSets()
        {
            ExportProcessResult written = new ExportProcessResult();
            written.TaskProcessDetails.AddTaskProcessDetailsRow(DateTime.Now, "done", 12, 1, "Docs", "Completed");
            written.ListProcessStatistics.AddListProcessStatisticsRow(DateTime.Now.ToString(), "http://src/Docs", "http://dst/Docs", "Docs",
                1, 12, 1, 11, 2, 9, 0, 1, 0, 0, 0, 3, 0, 11, 1, "Completed", "", 1);
            LibrarySettings librarySettings = new LibrarySettings();
            LibrarySettings.ExportLibraryPairRow pair = librarySettings.ExportLibraryPair.AddExportLibraryPairRow("http://src/Docs", "http://dst/Docs", "");
            LibrarySettings.LibraryRow library = librarySettings.Library.AddLibraryRow("http://dst/Docs", "Docs", "101", "1", "101", "");
            librarySettings.ContentType.AddContentTypeRow(library, "Document", true);
            librarySettings.AssociatedField.AddAssociatedFieldRow(pair, "Title", "Text", "Title", "Text", true, false, 0);
            string resultsFile = Path.Combine(folder, "results.xml");
            string settingsFile = Path.Combine(folder, "settings.xml");
            written.WriteXml(resultsFile);
            librarySettings.WriteXml(settingsFile);

            TaskRunnerCore taskCore = new TaskRunnerCore("", "", false, false, false, null, null, SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
            taskCore.ListItemProcessCountSet.ReadXml(resultsFile);
            taskCore.LibrarySettingsSet.ReadXml(settingsFile);

            ExportProcessResult.TaskProcessDetailsRow details = taskCore.ListItemProcessCountSet.TaskProcessDetails[0];
            Assert.Equal(1, details.TotalTaskErrorCount);
            Assert.True(details.IsDoesMetadataFileExistNull());
            Assert.Equal(9, taskCore.ListItemProcessCountSet.ListProcessStatistics[0].ExportedFileCount);
            LibrarySettings.ExportLibraryPairRow readPair = taskCore.LibrarySettingsSet.ExportLibraryPair[0];
            LibrarySettings.LibraryRow destination = (LibrarySettings.LibraryRow)taskCore.LibrarySettingsSet.Library.Rows.Find(readPair.DestinationName);
            Assert.NotNull(destination);
            Assert.Single(taskCore.LibrarySettingsSet.ContentType.Select("Library_ID = '" + destination.Name + "'"));
            Assert.Single(taskCore.LibrarySettingsSet.AssociatedField.Select("ExportIndex = '" + readPair.ExportIndex + "'"));
        }

        // Part of job 7: the run's activity logs are created under the task's activity folder when the run starts.
        [Fact]
        public void StartingTheActivityLogsCreatesTheLogFolderAndLogs()
        {
            TaskRunnerCore taskCore = new TaskRunnerCore("", "", false, false, false, null, null, false,
                SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
            string activityFolder = folder + Path.DirectorySeparatorChar;

            Assert.True(taskCore.CreateTaskActivityPersistance(activityFolder));
            Assert.True(taskCore.CloseTaskActivityPersistance());

            string logFolder = Path.Combine(folder, "Log");
            Assert.True(Directory.Exists(logFolder));
            foreach (string log in new[] { Constants.ActivityLog, Constants.InputActivityLog, Constants.ErrorActivityLog, Constants.MetadataErrorActivityLog })
                Assert.True(File.Exists(Path.Combine(logFolder, log)), log);
            Assert.NotEmpty(File.ReadAllLines(Path.Combine(logFolder, Constants.ActivityLog))[0]);
        }

        // Job 6: a re-import takes from the run's processed-items log only the items with files left over, and its
        // re-import file keeps only the items still included.
        [Fact]
        public void ReimportTakesOnlyTheItemsWithFilesLeftOver()
        {
            string log = Path.Combine(folder, "processed.xml");
            File.WriteAllText(log, "<Items>" +
                ProcessedItem("1", "http://src/Docs/a.docx", "http://dst/Docs/a.docx", "3", failedInCM: "1", doneInCM: "2") +
                ProcessedItem("2", "http://src/Docs/b.docx", "http://dst/Docs/b.docx", "2", failedInCM: "0", doneInCM: "2") +
                "</Items>");
            TaskSettings settings = new TaskSettings();
            settings.TaskType = br.td();
            settings.ReimportItemsFileName = log;

            ItemsToReimport items = settings.ReimportItems;

            DataRow failed = Assert.Single(items.ContentTable.Rows.Cast<DataRow>());
            Assert.Equal("http://src/Docs/a.docx", failed[XPlicaList.SourcePathColumnName]);
            Assert.Equal("0/0/1", failed[XPlicaList.FailedFilesColumnName]);

            items.FileName = Path.Combine(folder, "ItemsToReimport.csv");
            items.Save();
            Assert.Equal(2, File.ReadAllLines(items.FileName).Length);

            items.Update(false, "1", "http://dst/Docs/a.docx", "http://src/Docs/a.docx");
            items.Save();
            Assert.Single(File.ReadAllLines(items.FileName));
        }

        private static string ProcessedItem(string index, string source, string destination, string files, string failedInCM, string doneInCM)
        {
            return "<" + XPlicaList.DistributionRowElementName +
                " " + XPlicaList.DestinationIndexColumnName + "='" + index + "'" +
                " " + XPlicaList.SourceURLBeforeDMM + "='" + source + "'" +
                " " + XPlicaList.TargetURLAfterDMM + "='" + destination + "'" +
                " " + XPlicaList.SourceFilesCount + "='" + files + "' " + XPlicaList.SourcePumFilesCount + "='0' " + XPlicaList.SourceDmmFilesCount + "='0'" +
                " " + XPlicaList.SequencialCountOfFilesWithUniqueNames_CM + "='" + failedInCM + "'" +
                " " + XPlicaList.SequencialCountOfFilesWithUniqueNames_Pum + "='' " + XPlicaList.SequencialCountOfFilesWithUniqueNames_DMM + "=''" +
                " " + XPlicaList.TrailingCountOfFilesWithUniqueNames_CM + "='' " + XPlicaList.TrailingCountOfFilesWithUniqueNames_Pum + "=''" +
                " " + XPlicaList.TrailingCountOfFilesWithUniqueNames_DMM + "=''" +
                " " + XPlicaList.UpToVersion10Files_CM + "='" + doneInCM + "' " + XPlicaList.UpToVersion10Files_Pum + "=''" +
                " " + XPlicaList.UpToVersion10Files_DMM + "='' " + XPlicaList.SourceNumberOfVersions + "='1.0'/>";
        }

        // A run writes its migrated-items file (TaskRunnerCore.ImportedItemsAndRuleTables) over the one of an earlier run: when its table holds
        // fewer items than that file (lines the reload could not read are skipped), nothing of the longer file stays.
        [Fact]
        public void RunWritesItsMigratedItemsFileWhole()
        {
            string itemsFile = Path.Combine(folder, "ImportedItemDetails.csv");
            WriteMigratedItems(itemsFile, "http://dst/Docs/a.docx", "http://dst/Docs/b.docx", "http://dst/Docs/c.docx");
            WriteMigratedItems(itemsFile, "http://dst/Docs/a.docx");

            Assert.Equal(2, File.ReadAllLines(itemsFile).Length);
        }

        private void WriteMigratedItems(string itemsFile, params string[] destinations)
        {
            TaskRunnerCore runner = new TaskRunnerCore("", "", false, false, false, null, null, SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
            runner._taskType = br.td();
            typeof(TaskRunnerCore).GetMethod("CreateMigratedItemsTable", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(runner, null);
            foreach (string destination in destinations)
                runner.AddImportedItems(destination, DateTime.Now, folder, "1.0");
            runner.WriteImportedItems(folder, itemsFile);
        }

        // A run's activity log (TaskRunnerCore.ActivityTracking) gives each row a value under each column of its header.
        [Fact]
        public void ActivityLogRowHasAValueForEachHeaderColumn()
        {
            string logFolder = folder + Path.DirectorySeparatorChar;
            TaskRunnerCore runner = new TaskRunnerCore("", "", false, false, false, null, null, SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
            runner._taskType = br.td();
            Assert.True(runner.CreateTaskActivityPersistance(logFolder));
            runner.TrackImportProcess();
            runner.CloseTaskActivityPersistance();

            string[] lines = File.ReadAllLines(logFolder + "Log\\" + Constants.ActivityLog);
            char delimiter = Product.JetTextDelimiter[0];
            Assert.Equal(lines[0].Split(delimiter).Length, lines[1].Split(delimiter).Length);
        }

        // Job 4: the CSV lookup file gives the metadata of each file-system path that is imported.
        [Fact]
        public void MetadataLookupFileGivesTheMetadataOfEachPath()
        {
            string lookupFile = Path.Combine(folder, "metadata.csv");
            File.WriteAllText(lookupFile,
                CommonStrings.m_sPathToMetadataColumnHeader + ",Title,Department\r\n" +
                "C:\\Share\\a.docx,Plan A,R&amp;D\r\n" +
                "C:\\Share\\b.docx,Plan B,Sales\r\n");
            long recordCount;
            LookupDataFile checkedFile = new LookupDataFile();
            Assert.True(checkedFile.IsValidMetadataTable(lookupFile, string.Empty, out recordCount));
            Assert.Equal(2, recordCount);
            Assert.False(checkedFile.DoesMetadataContainForDocumentVersions);

            LookupDataFile lookup = new LookupDataFile();
            lookup.FileName = lookupFile;
            Assert.True(lookup.Read());

            Assert.Equal(2, lookup.ContentTable.Rows.Count);
            Assert.Equal("Plan B", lookup.ContentTable.Rows[1]["Title"]);
        }

        // The lookup file must name the path of each file; without that column it is refused.
        [Fact]
        public void MetadataLookupFileWithoutPathColumnIsRefused()
        {
            string lookupFile = Path.Combine(folder, "metadata.csv");
            File.WriteAllText(lookupFile, "Title,Department\r\nPlan A,Sales\r\n");
            LookupDataFile lookup = new LookupDataFile();

            Exception refused = Assert.ThrowsAny<Exception>(() => lookup.IsValidMetadataTable(lookupFile, string.Empty));
            Assert.Equal(CommonStrings.m_sMissingColumnExceptionMessage, refused.Message);
            Assert.Null(lookup.ContentTable);
        }

        // An incremental run skips the versions up to the one it migrated last: after 1.9, version 1.10 is newer and is exported.
        [Fact]
        public void VersionAfterTheLastMigratedOneIsExported()
        {
            TaskRunnerCore runner = new TaskRunnerCore("", "", false, false, false, null, null, SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
            TaskSettings task = TaskSettings.CreateInstance("", "");
            task.FileOptions.VersionType = Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.AllVersions;
            Action<string, object> set = (name, value) => typeof(TaskRunnerCore).GetField(name, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).SetValue(runner, value);
            set("_taskSettings", task);
            set("_itemConditionQuery", Constants.USE_ALTERNATE_MIGRATION);
            set("_itemAuditDate", DateTime.Now);
            set("_versionFromItemsMigrated", "1.9");

            Assert.False(runner.CanExportFile(-1, new Version(1, 9), DateTime.Now.AddDays(-1)));
            Assert.True(runner.CanExportFile(-1, new Version(1, 10), DateTime.Now.AddDays(-1)));
        }

        // A workflow page with no list ID to replace (TaskRunnerCore.WorkflowFileRewrite) is handed back to be saved with its own content.
        [Fact]
        public void WorkflowPageWithoutListIdsIsSavedWhole()
        {
            const string page = "<%@ Page Language=\"C#\" %><WebPartPages:WebPartZone runat=\"server\" ID=\"Main\" />";
            TaskRunnerCore runner = new TaskRunnerCore("", "", false, false, false, null, null, SPAuthenticationMode.Default, SPAuthenticationMode.Default, null, null);
            Stream content = (Stream)typeof(TaskRunnerCore).GetMethod("ReplaceListIdsInWebPartForWorkflows", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                .Invoke(runner, new object[] { null, "Approval", new MemoryStream(System.Text.Encoding.UTF8.GetBytes(page)) });

            using (StreamReader reader = new StreamReader(content))
                Assert.Equal(page, reader.ReadToEnd());
        }
    }
}
