using System;
using System.Data;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using Pelvera.SPListX.Exporting.Model;
using Xunit;
using StringTable = ListExport.StringTable;

namespace ListExporter.Tests
{
    /// <summary>
    /// Job 3, its input: a batch task names a workbook of lists to export; the task hands the engine its rows
    /// (TaskSettings.ExportItems, read through the batch-sheet reader).
    /// </summary>
    public class BatchSheetTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "listexporter-batch-" + Guid.NewGuid().ToString("N"));

        /// <summary>A workbook of one sheet; the first row holds the column names.</summary>
        private string WriteWorkbook(string sheetName, params string[][] rows)
        {
            Directory.CreateDirectory(folder);
            // A workbook as a user names it: its extension decides that the file is read as a workbook.
            string file = Path.Combine(folder, "batch.xlsx");
            using (SpreadsheetDocument document = SpreadsheetDocument.Create(file, SpreadsheetDocumentType.Workbook))
            {
                WorkbookPart workbook = document.AddWorkbookPart();
                workbook.Workbook = new Workbook();
                WorksheetPart sheetPart = workbook.AddNewPart<WorksheetPart>();
                var data = new SheetData();
                for (int r = 0; r < rows.Length; r++)
                {
                    var row = new Row { RowIndex = (uint)(r + 1) };
                    for (int c = 0; c < rows[r].Length; c++)
                    {
                        row.Append(new Cell
                        {
                            CellReference = ((char)('A' + c)).ToString() + (r + 1),
                            DataType = CellValues.InlineString,
                            InlineString = new InlineString(new Text(rows[r][c]))
                        });
                    }
                    data.Append(row);
                }
                sheetPart.Worksheet = new Worksheet(data);
                workbook.Workbook.AppendChild(new Sheets()).Append(new Sheet { Name = sheetName, SheetId = 1, Id = workbook.GetIdOfPart(sheetPart) });
                workbook.Workbook.Save();
            }
            return file;
        }

        [Fact]
        public void BatchTask_HandsTheEngineTheListsOfItsWorkbook()
        {
            string file = WriteWorkbook("Lists",
                new[] { StringTable.Њ(), StringTable.Ќ() },
                new[] { "http://127.0.0.1:1/sites/test/Lists/Tasks", "Tasks" },
                new[] { "http://127.0.0.1:1/sites/test/Shared Documents", "Documents" });
            var settings = new TaskSettings();
            // The export mode a batch task is saved with.
            settings.SetExportMode(StringTable.ReadStringAt2470Len8());
            settings.BatchOptions.BatchFileName = file;
            settings.BatchOptions.BatchSheetName = "Lists";

            DataTable items = settings.ExportItems.Table;

            Assert.Equal(new[] { "http://127.0.0.1:1/sites/test/Lists/Tasks", "http://127.0.0.1:1/sites/test/Shared Documents" },
                items.Rows.Cast<DataRow>().Select(r => (string)r[StringTable.Њ()]).ToArray());
            Assert.Equal("Documents", items.Rows[1][StringTable.Ќ()]);
        }

        // Job 3's run counts the task's items before it exports them (ListExporter.Setup.cs:114); Mono has no OLE DB.
        [Fact]
        public void ItemsWorkbook_IsCountedWithoutOleDb()
        {
            string file = WriteWorkbook("Lists",
                new[] { StringTable.Њ(), StringTable.Ќ() },
                new[] { "http://127.0.0.1:1/sites/test/Lists/Tasks", "Tasks" },
                new[] { "http://127.0.0.1:1/sites/test/Shared Documents", "Documents" });
            var settings = new TaskSettings();
            settings.SetExportMode(StringTable.ReadStringAt2470Len8());
            settings.BatchOptions.BatchFileName = file;
            settings.BatchOptions.BatchSheetName = "Lists";

            Assert.Equal(2, settings.ExportItems.GetTotalRowCount());
        }

        // Job 3's run as 008's runner starts it (TaskRunCommand.Run: the engine on the task's site, the run's folder,
        // RunTask): each row of the task's workbook is taken to the server (the engine shows its busy marquee as it
        // connects), none skipped on the way.
        [Fact]
        public void BatchRun_TakesEachRowOfItsWorkbookToTheServer()
        {
            string file = WriteWorkbook("Lists",
                new[] { StringTable.Њ(), StringTable.Ќ() },
                new[] { "http://127.0.0.1:1/sites/test/Lists/Tasks", "Tasks" },
                new[] { "http://127.0.0.1:1/sites/test/Shared Documents", "Documents" });
            string tasksRoot = Pelvera.SPListX.TaskBase.TasksRoot;
            string dataRoot = Environment.GetEnvironmentVariable("PELVERA_DATA_ROOT");
            Pelvera.SPListX.TaskBase.TasksRoot = Path.Combine(folder, "Tasks");
            Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(folder, "Data"));
            try
            {
                TaskSettings settings = TaskSettings.CreateTaskSettings(string.Empty, StringTable.ReadStringAt2470Len8());
                settings.SetTaskName("batch-run");
                settings.SourceSite.URL = "http://127.0.0.1:1/sites/test";
                settings.BatchOptions.BatchFileName = file;
                settings.BatchOptions.BatchSheetName = "Lists";
                Assert.True(settings.Save());
                App.Core.ITaskRunner engine = new ListExport.ListExporter(settings.SourceSite.URL, settings.SourceSite.URL, string.Empty,
                    System.Net.CredentialCache.DefaultCredentials, settings.SourceSite.AuthenticationMode, false, false, string.Empty);
                int connecting = 0;
                engine.TaskRunnerEventSource.MessageReceived += (sender, e) => { };
                engine.TaskRunnerEventSource.PairReceived += (sender, e) => { };
                engine.TaskRunnerEventSource.FlagChanged += (sender, canCancel) => { };
                engine.TaskRunnerEventSource.LoadedChanged += (sender, busy) => { if (busy) connecting++; };
                Assert.True(engine.CreateTaskActivityPersistance(Path.Combine(folder, "Run")));
                bool isScheduledRun = false;

                engine.RunTask("batch-run", ref isScheduledRun);
                engine.CloseTaskActivityPersistance();

                Assert.Equal(2, connecting);
            }
            finally
            {
                Pelvera.SPListX.TaskBase.TasksRoot = tasksRoot;
                Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", dataRoot);
            }
        }

        [Fact]
        public void WorkbookWithoutTheListColumn_IsRefused()
        {
            string file = WriteWorkbook("Lists", new[] { "Something else" }, new[] { "http://127.0.0.1:1/sites/test/Lists/Tasks" });
            var settings = new TaskSettings();
            settings.SetExportMode(StringTable.ReadStringAt2470Len8());

            Exception refused = Assert.ThrowsAny<Exception>(() => settings.ExportItems.Open(file, "Lists"));

            Assert.Contains(file, refused.Message);
        }

        public void Dispose()
        {
            if (Directory.Exists(folder)) Directory.Delete(folder, true);
        }
    }
}
