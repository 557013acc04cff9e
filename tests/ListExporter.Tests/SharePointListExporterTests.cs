using System;
using System.Collections.Generic;
using System.Data.SQLite;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Linq;
using DocumentFormat.OpenXml.Spreadsheet;
using DocumentFormat.OpenXml.Packaging;
using ExcelExport;
using ExportTasks;
using Pelvera.SPListX.Exporting.Model;
using Xunit;

namespace ListExporter.Tests
{
    /// <summary>
    /// Job 7, its metadata step: 014's engine writes a library's metadata file through the writer that
    /// FileMetadataWriter.Open picks for the task's format (CSV, XLSX or XML), in the order the item exporters
    /// call it: create, start the sheet, the column headers, the rows, close.
    /// </summary>
    [Collection(EngineSettings.Name)]
    public class SharePointListExporterTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "listexporter-014-" + Guid.NewGuid().ToString("N"));

        [Theory]
        [InlineData(MetadataOptions.MetadataFileType.CSV)]
        [InlineData(MetadataOptions.MetadataFileType.XLSX)]
        [InlineData(MetadataOptions.MetadataFileType.XML)]
        public void MetadataFile_HoldsTheHeadersAndRowsOfTheLibrary(MetadataOptions.MetadataFileType format)
        {
            Directory.CreateDirectory(folder);
            SharePointListExporter.TaskSettings = new TaskSettings();
            string path = Path.Combine(folder, "metadata." + format.ToString().ToLowerInvariant());
            var workbook = new SpreadsheetWriter2(path);
            var columns = new List<string> { "Title", "Modified" };
            var rows = new Dictionary<string, Dictionary<string, string>>
            {
                { "1", new Dictionary<string, string> { { "Title", "readme.txt" }, { "Modified", "2026-01-15" } } },
                { "2", new Dictionary<string, string> { { "Title", "budget.xlsx" } } }
            };

            MetadataFileWriters.ExportSession writer = MetadataFileWriters.ExportSession.Open(path, format, workbook, "Shared Documents", null);
            writer.Create();
            writer.Initialize();
            writer.WriteColumnHeaders(columns);
            writer.WriteRows(rows, columns);
            writer.CloseWriter();
            workbook.Save2();

            string[][] written = ReadRows(path, format);
            Assert.Equal(new[] { "Title", "Modified" }, written[0]);
            Assert.Equal(new[] { "readme.txt", "2026-01-15" }, written[1]);
            Assert.Equal(new[] { "budget.xlsx", "" }, written[2]);
            Assert.Equal(3, written.Length);
        }

        [Fact]
        public void XlsxMetadataFile_NamesEachCellByItsColumnAndRow()
        {
            Directory.CreateDirectory(folder);
            SharePointListExporter.TaskSettings = new TaskSettings();
            string path = Path.Combine(folder, "metadata.xlsx");
            var workbook = new SpreadsheetWriter2(path);
            var columns = new List<string> { "Title", "Modified" };
            var rows = new Dictionary<string, Dictionary<string, string>>
            {
                { "1", new Dictionary<string, string> { { "Title", "readme.txt" }, { "Modified", "2026-01-15" } } }
            };

            MetadataFileWriters.ExportSession writer = MetadataFileWriters.ExportSession.Open(path, MetadataOptions.MetadataFileType.XLSX, workbook, "Shared Documents", null);
            writer.Create();
            writer.Initialize();
            writer.WriteColumnHeaders(columns);
            writer.WriteRows(rows, columns);
            writer.CloseWriter();
            workbook.Save2();

            using (SpreadsheetDocument document = SpreadsheetDocument.Open(path, false))
            {
                Row[] written = document.WorkbookPart.WorksheetParts.Single().Worksheet.Descendants<Row>().ToArray();
                Assert.Equal(new uint[] { 1, 2 }, written.Select(row => row.RowIndex.Value).ToArray());
                Assert.Equal(new[] { "A1", "B1", "A2", "B2" }, written.SelectMany(row => row.Elements<Cell>()).Select(c => c.CellReference.Value).ToArray());
            }
        }

        /// <summary>The file's header row and data rows, two cells each.</summary>
        private static string[][] ReadRows(string path, MetadataOptions.MetadataFileType format)
        {
            switch (format)
            {
                case MetadataOptions.MetadataFileType.XLSX:
                    using (SpreadsheetDocument document = SpreadsheetDocument.Open(path, false))
                    {
                        return document.WorkbookPart.WorksheetParts.Single().Worksheet.Descendants<Row>()
                            .Select(row => new[] { "A", "B" }.Select(column => row.Elements<Cell>()
                                .FirstOrDefault(c => c.CellReference.Value.StartsWith(column))?.InnerText ?? "").ToArray())
                            .ToArray();
                    }
                case MetadataOptions.MetadataFileType.XML:
                    XElement[] records = XDocument.Load(path).Root.Elements().ToArray();
                    Assert.Equal("Shared Documents", XmlConvert.DecodeName(XDocument.Load(path).Root.Name.LocalName));
                    return new[] { records[0].Elements().Select(e => e.Name.LocalName).ToArray() }
                        .Concat(records.Select(r => r.Elements().Select(e => e.Value).ToArray())).ToArray();
                default:
                    string[] lines = File.ReadAllLines(path);
                    // Every cell ends with the delimiter; it is read from the header line.
                    string delimiter = lines[0].Substring(5, lines[0].IndexOf("Modified", StringComparison.Ordinal) - 5);
                    return lines.Select(line => line.Split(new[] { delimiter }, StringSplitOptions.None).Take(2).ToArray()).ToArray();
            }
        }

        [Fact]
        public async Task Database_FlushDuringABatchWaitsForItsCommit()
        {
            Directory.CreateDirectory(folder);
            string path = Path.Combine(folder, "log.db");
            // The test runner loads the assemblies from a shadow copy, where Mono looks for SQLite's native library.
            string native = Path.Combine(Path.GetDirectoryName(typeof(SQLiteConnection).Assembly.Location), "SQLite.Interop.dll");
            if (!File.Exists(native)) File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SQLite.Interop.dll"), native);
            SQLiteConnection.CreateFile(path);
            using (var other = new SQLiteConnection("Data Source=" + path))
            {
                other.Open();
                new SQLiteCommand("CREATE TABLE Log (Id INTEGER)", other).ExecuteNonQuery();
                var writer = new SqliteWriter(path, CancellationToken.None);
                var connection = new SQLiteConnection("Data Source=" + path);
                connection.Open();
                typeof(SqliteWriter).GetField("connection", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(writer, connection);

                // Another connection holds the write lock, so the batch waits for it at its start.
                SQLiteTransaction held = other.BeginTransaction();
                var command = new SQLiteCommand("INSERT INTO Log (Id) VALUES (1)");
                await writer.SubmitCommandAsync(command);
                Task first = writer.EnqueueWriteAsync(command);
                await Task.Delay(500);
                Task second = writer.EnqueueWriteAsync(null);
                await Task.WhenAny(Task.WhenAll(first, second), Task.Delay(500));
                Assert.False(first.IsCompleted || second.IsCompleted);

                held.Rollback();
                await Task.WhenAll(first, second);
                Assert.Equal(1L, new SQLiteCommand("SELECT COUNT(*) FROM Log", other).ExecuteScalar());
                await writer.CompleteAsync();
                connection.Close();
            }
        }

        public void Dispose()
        {
            if (Directory.Exists(folder)) Directory.Delete(folder, true);
        }
    }
}
