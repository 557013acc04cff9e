// What SPFeatureReader (.ExportWeb turns the ids of a web's features into display names with it) reads and that no file of the
// first commit holds (missing from the first commit): the metadata file reader's paged members under FileInfoFetcher (035's
// FileInfoFetcher has the sheet and encoding helpers only; the task wizard, 027, reads the same four members), written
// from their callers - IsValidMetadataTable(path, sheet, flag) loads a file and says whether it holds a table,
// TotalReordCount is its number of records, ReadMetadataFileAsPage(start, count) takes a page of them and
// ExtractedMetadataTable() hands that page. Excel workbooks are read through 017's OpenXmlManager, other files as
// comma-separated text (header row first). Also the reader's Constants, placeholders that hold their own name.
using System;
using System.Data;
using System.IO;
using Microsoft.VisualBasic.FileIO;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica.Exporting
{
    public static partial class Constants
    {
        public const string FeaturesFileFamily1 = nameof(FeaturesFileFamily1);
        public const string FeaturesFileFamily2 = nameof(FeaturesFileFamily2);
        public const string FeaturesFileFamily3 = nameof(FeaturesFileFamily3);
        public const string FeaturesFileLatest = nameof(FeaturesFileLatest);
        public const string FeatureReaderLogTitle = nameof(FeatureReaderLogTitle);
        public const string SetFamilyInfoError = nameof(SetFamilyInfoError);
        public const string PrepareSiteFeatureError = nameof(PrepareSiteFeatureError);
        public const string FeatureIdFilter = nameof(FeatureIdFilter);
        public const string FeatureDisplayNameColumn = nameof(FeatureDisplayNameColumn);
        public const string FeatureDisplayNameError = nameof(FeatureDisplayNameError);
    }

    internal static class MetadataFileReader
    {
        private static DataTable _table;
        private static DataTable _page;

        extension(FileInfoFetcher)
        {
            /// <summary>The number of records of the file IsValidMetadataTable loaded (0 when none).</summary>
            public static double TotalReordCount => _table != null ? _table.Rows.Count : 0;

            /// <summary>Loads the metadata file (the sheet of a workbook, else comma-separated text with a header row):
            /// true when it holds a table with at least one column. The flag of the callers changes nothing here.</summary>
            public static bool IsValidMetadataTable(string filePath, string sheetName, bool flag)
            {
                _table = null;
                _page = null;
                string errorMessage = string.Empty;
                if (IsWorkbook(filePath))
                {
                    _table = OpenXmlManager.GetExtractedMetadataTable(filePath, sheetName, ref errorMessage);
                }
                else
                {
                    _table = ReadText(filePath, ref errorMessage);
                }
                if (!string.IsNullOrEmpty(errorMessage))
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("FileInfoFetcher", "IsValidMetadataTable", filePath, errorMessage);
                }
                return _table != null && _table.Columns.Count > 0;
            }

            /// <summary>Takes the records from startIndex on, at most count of them, as the extracted page.</summary>
            public static void ReadMetadataFileAsPage(int startIndex, int count)
            {
                _page = _table != null ? _table.Clone() : null;
                if (_table == null)
                {
                    return;
                }
                for (int index = Math.Max(0, startIndex); index < _table.Rows.Count && index < startIndex + count; index++)
                {
                    _page.ImportRow(_table.Rows[index]);
                }
            }

            /// <summary>The page ReadMetadataFileAsPage took (null before any file was loaded).</summary>
            public static DataTable ExtractedMetadataTable() => _page;
        }

        private static bool IsWorkbook(string filePath)
        {
            string extension = Path.GetExtension(filePath ?? string.Empty);
            return string.Equals(extension, ".xlsx", StringComparison.OrdinalIgnoreCase) || string.Equals(extension, ".xlsm", StringComparison.OrdinalIgnoreCase);
        }

        private static DataTable ReadText(string filePath, ref string errorMessage)
        {
            try
            {
                DataTable table = new DataTable();
                using (TextFieldParser parser = new TextFieldParser(filePath, FileInfoFetcher.DetectEncoding(filePath)))
                {
                    parser.TextFieldType = FieldType.Delimited;
                    parser.SetDelimiters(",");
                    parser.HasFieldsEnclosedInQuotes = true;
                    string[] header = parser.EndOfData ? null : parser.ReadFields();
                    if (header == null)
                    {
                        return table;
                    }
                    foreach (string name in header)
                    {
                        table.Columns.Add(name);
                    }
                    while (!parser.EndOfData)
                    {
                        string[] fields = parser.ReadFields();
                        DataRow row = table.NewRow();
                        for (int index = 0; index < fields.Length && index < table.Columns.Count; index++)
                        {
                            row[index] = fields[index];
                        }
                        table.Rows.Add(row);
                    }
                }
                return table;
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                return null;
            }
        }
    }
}
