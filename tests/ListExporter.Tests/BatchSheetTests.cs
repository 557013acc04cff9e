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

        // Job 3's run counts the task's items before it exports them (ListExporter.9.2.cs:114); Mono has no OLE DB.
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
