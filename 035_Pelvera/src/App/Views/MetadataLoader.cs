/*
 * Loads a metadata file into a DataTable and validates it. The file is handled by extension. A
 * missing file or a .xls file is rejected, .xlsx goes through ExcelImporter, and anything else is
 * read as delimited text using the delimiter from ProductSettings. Every failure ends as a single
 * thrown Exception carrying errorMessage, so LoadMetadata either returns true or throws. A valid
 * table has a 'Source Path' column plus at least one other column, and GetMetadataTable returns
 * it.
 */
using System;
using System.Data;
using System.IO;
using System.Web;
using ImportLibrary;
using App.Serialization;
namespace App.Views
{
    public class MetadataLoader
    {
        private DataTable metadataTable;
        public bool LoadMetadata(string file, string password, bool includeHeader)
        {
            bool error = false; string errorMessage = string.Empty;
            // Clears the previous table's contents first, so after a failed load GetMetadataTable
            // returns an emptied table rather than the old data.
            if (metadataTable != null)
            {
                metadataTable.Columns.Clear();
                metadataTable.Rows.Clear();
            }

            if (!File.Exists(file))
            {
                error = true;
                errorMessage = "Unable to locate / access the metadata file.";
            }
            else if (file.EndsWith(".xls", StringComparison.InvariantCultureIgnoreCase))
            {
                error = true;
                errorMessage = "DocKIT supports csv, txt, xlsx file formats only. Select a different file.";
            }
            else if (file.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // The row count is requested only so that a read error can surface through
                    // errorMessage.
                    metadataTable = ExcelImporter.GetExtractedMetadataTable(file, password, 1, 1, ref errorMessage); if (string.IsNullOrEmpty(errorMessage)) ExcelImporter.GetRowCount(file, password, ref errorMessage);
                }
                catch (Exception ex) { error = true; errorMessage = ex.Message; }
            }
            else
            {
                try
                {
                    ProductSettings _fi = new ProductSettings(); string _delimiter = _fi.JetTextDelimiter;
                    metadataTable = SpreadsheetReader.GetCSVMetadataTable(file, _delimiter, 1, 1, ref errorMessage); if (string.IsNullOrEmpty(errorMessage)) SpreadsheetReader.GetFileLinesCount(file, ref errorMessage);
                }
                catch (Exception ex) { error = true; errorMessage = ex.Message; }
            }

            // A load that returned no table, or set errorMessage without throwing, still counts as
            // a failure. The generic text is used only when no message was given.
            if (!error && (metadataTable == null || !string.IsNullOrEmpty(errorMessage)))
            {
                error = true;
                if (string.IsNullOrEmpty(errorMessage))
                    errorMessage = "Unable to read the metadata file.";
            }

            if (!error && metadataTable != null)
            {
                // A table whose only column is Source Path passes this check but fails the next
                // one, so at least two columns are required.
                if (metadataTable.Columns.IndexOf("Source Path") == -1)
                {
                    errorMessage = "No column with name 'Source Path' found in the metadata file";
                    error = true;
                }
                else if (metadataTable.Columns.Count == 1)
                {
                    errorMessage = "Metadata file should contain more than one column.";
                    error = true;
                }
                if (!error)
                {
                    foreach (System.Data.DataColumn _dc in  metadataTable.Columns)
                    {
                        // Decodes HTML entities in headers, so "A &amp; B" becomes "A & B".
                        _dc.ColumnName = HttpUtility.HtmlDecode(_dc.ColumnName);
                    }
                }
            }
            if (error)
            {
                throw new Exception(errorMessage);
            }
            return true;
        }
        public DataTable GetMetadataTable()
        {
            return metadataTable;
        }
    }
}
