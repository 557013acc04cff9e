// Missing reader of the batch sheets of the list exporter (.xlsx through DocumentFormat.OpenXml): the first
// row holds the column names, the rows below it the data.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;

namespace App.ExportFilters
{
    internal static class SheetReader
    {
        public static DataTable GetDataTable(string fileName, string sheetName, ref string message)
        {
            return GetDataTable(fileName, sheetName, 1, int.MaxValue, ref message);
        }

        /// <summary>Reads count data rows, starting at the 1-based data row startRow.</summary>
        public static DataTable GetDataTable(string fileName, string sheetName, int startRow, int count, ref string message)
        {
            var table = new DataTable(sheetName);
            try
            {
                List<List<string>> rows = ReadRows(fileName, sheetName);
                if (rows.Count == 0) return table;
                foreach (string header in rows[0])
                {
                    string name = header;
                    int n = 1;
                    while (table.Columns.Contains(name)) name = header + (n++);
                    table.Columns.Add(name, typeof(string));
                }
                for (int i = Math.Max(startRow, 1); i < rows.Count && i - Math.Max(startRow, 1) < count; i++)
                {
                    DataRow row = table.NewRow();
                    for (int c = 0; c < table.Columns.Count && c < rows[i].Count; c++) row[c] = rows[i][c];
                    table.Rows.Add(row);
                }
            }
            catch (Exception ex)
            {
                message = ex.Message;
                throw;
            }
            return table;
        }

        /// <summary>Number of data rows of the sheet.</summary>
        public static long GetRows(string fileName, string sheetName, ref string message)
        {
            try
            {
                return Math.Max(ReadRows(fileName, sheetName).Count - 1, 0);
            }
            catch (Exception ex)
            {
                message = ex.Message;
                throw;
            }
        }

        private static List<List<string>> ReadRows(string fileName, string sheetName)
        {
            var result = new List<List<string>>();
            using (SpreadsheetDocument document = SpreadsheetDocument.Open(fileName, false))
            {
                WorkbookPart workbook = document.WorkbookPart;
                string name = (sheetName ?? string.Empty).TrimEnd('$');
                Sheet sheet = workbook.Workbook.Descendants<Sheet>().FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
                    ?? workbook.Workbook.Descendants<Sheet>().FirstOrDefault();
                if (sheet == null) return result;
                var part = (WorksheetPart)workbook.GetPartById(sheet.Id);
                SharedStringTable shared = workbook.SharedStringTablePart == null ? null : workbook.SharedStringTablePart.SharedStringTable;
                foreach (Row row in part.Worksheet.Descendants<Row>())
                {
                    var values = new List<string>();
                    foreach (Cell cell in row.Elements<Cell>())
                    {
                        int column = ColumnIndex(cell.CellReference);
                        while (values.Count < column) values.Add(string.Empty);
                        values.Add(CellText(cell, shared));
                    }
                    result.Add(values);
                }
            }
            return result;
        }

        private static int ColumnIndex(string reference)
        {
            if (string.IsNullOrEmpty(reference)) return 0;
            int index = 0;
            foreach (char ch in reference)
            {
                if (!char.IsLetter(ch)) break;
                index = index * 26 + (char.ToUpperInvariant(ch) - 'A' + 1);
            }
            return index - 1;
        }

        private static string CellText(Cell cell, SharedStringTable shared)
        {
            if (cell.DataType != null && cell.DataType.Value == CellValues.SharedString && shared != null)
                return shared.ElementAt(int.Parse(cell.CellValue.Text)).InnerText;
            if (cell.DataType != null && cell.DataType.Value == CellValues.InlineString)
                return cell.InlineString == null ? string.Empty : cell.InlineString.InnerText;
            return cell.CellValue == null ? string.Empty : cell.CellValue.Text;
        }
    }
}

namespace DataReaders
{
    internal static class SheetReader
    {
        /// <summary>Number of data rows of a sheet.</summary>
        public static long GetRowCount(string fileName, string sheetName, ref string message)
        {
            return App.ExportFilters.SheetReader.GetRows(fileName, sheetName, ref message);
        }
    }
}
