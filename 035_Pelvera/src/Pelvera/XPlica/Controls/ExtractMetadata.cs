/*
 * Checks that a metadata file, either xlsx or delimited text, can be read and has the expected
 * columns, and keeps the loaded table for later retrieval through ExtractedMetadataTable.
 * IsValidMetadataTable tracks a failure flag and a message along the way. At the end it throws a
 * single Exception instead of returning false, so callers must catch it to learn why validation
 * failed. The table field is reused across calls, so a failed call may leave it emptied or holding
 * a table that failed the column checks.
 */
using System;
using System.Data;
using System.IO;
using System.Data.OleDb;
using Pelvera.Windows.Application.Data;
using System.Web;
using Pelvera.Common.TabularSynchronizer.DataAdapter;

namespace Pelvera.XPlica.Controls
{
    public class ExtractMetadata
    {
        private DataTable m_ExtractedMetadataTable;

        public bool IsValidMetadataTable(string MetadataFile, string SheetName, bool isMetadataFile)
        {
            bool ex = false;
            string message = string.Empty;
            // Emptying the previous table first means an early failure, such as a missing file,
            // does not leave old data visible through ExtractedMetadataTable.
            if (m_ExtractedMetadataTable != null)
            {
                m_ExtractedMetadataTable.Columns.Clear();
                m_ExtractedMetadataTable.Rows.Clear();
            }
            if (!File.Exists(MetadataFile))
            {
                ex = true;
                message = "Unable to locate / access the metadata file.";
            }
            else if (MetadataFile.EndsWith(".xls", StringComparison.InvariantCultureIgnoreCase))
            {
                // Legacy .xls is rejected explicitly. Any other extension, including csv, txt or
                // none at all, falls through to the delimited-text reader.
                ex = true;
                message = "Dockit supports csv, txt, xlsx file formats only. Select a different file.";
            }
            else
            {
                if (MetadataFile.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
                {
                    try
                    {
                        // The reader reports problems through message as well as by throwing. The
                        // row count call runs only when message is still empty, and its result is
                        // discarded, so its only effect is to surface further errors through
                        // message.
                        m_ExtractedMetadataTable = Pelvera.Windows.Application.Data.OpenXmlManager.GetExtractedMetadataTable(MetadataFile, SheetName, 1, 1, ref message);
                        if (string.IsNullOrEmpty(message))
                            Pelvera.Windows.Application.Data.OpenXmlManager.GetRowCount(MetadataFile, SheetName, ref message);
                    }
                    catch (Exception ex1)
                    {
                        ex = true;
                        message = ex1.Message;
                    }
                }
                else
                {
                    try
                    {
                        // The delimiter comes from product settings, not from the file extension,
                        // so a .txt file and a .csv file are parsed with the same delimiter.
                        ProductSettings m_ProductSettings = new ProductSettings();
                        string m_Delimiter = m_ProductSettings.JetTextDelimiter;
                        m_ExtractedMetadataTable = Pelvera.Windows.Application.Data.TextReader.GetCSVMetadataTable(MetadataFile, m_Delimiter, 1, 1, ref message);
                        if (string.IsNullOrEmpty(message))
                            Pelvera.Windows.Application.Data.TextReader.GetFileLinesCount(MetadataFile, ref message);
                    }
                    catch (Exception ex1)
                    {
                        ex = true;
                        message = ex1.Message;
                    }
                }
                // Folds the ref-message channel into the same failure flag, so a reader that
                // returns a message without throwing still causes the exception below.
                if (!ex && !string.IsNullOrEmpty(message))
                {
                    ex = true;
                }
                // If a reader returned null without any message, the column checks are skipped and
                // the method still returns true.
                if ((!ex && m_ExtractedMetadataTable != null))
                {
                    // The column name check is exact and runs before decoding, so an encoded
                    // header such as "Source&#32;Path" is not matched.
                    if (m_ExtractedMetadataTable.Columns.IndexOf("Source Path") == -1)
                    {
                        message = "No column with name 'Source Path' found in the metadata file";
                        ex = true;
                    }
                    else if (m_ExtractedMetadataTable.Columns.Count == 1)
                    {
                        // A file whose only header is Source Path fails here, while one with
                        // Source Path and one more header passes.
                        message = "Metadata file should contain more than one column.";
                        ex = true;
                    }
                    if (!ex)
                    {
                        foreach (DataColumn col in m_ExtractedMetadataTable.Columns)
                        {
                            // Decoding runs only after both checks pass, so an entity such as
                            // &amp; in a header becomes & in the returned table's column name.
                            col.ColumnName = HttpUtility.HtmlDecode(col.ColumnName);
                        }
                    }
                }
            }
            if (ex == true)
            {
                // Every failure, including reader exceptions, is rethrown as a plain Exception
                // carrying only the message text, so callers do not see the original exception
                // type.
                throw new Exception(message);
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Returns the table from the last IsValidMetadataTable call, or null if none has run. It
        /// is the same object reused across calls.
        /// </summary>
        public DataTable ExtractedMetadataTable()
        {
            return m_ExtractedMetadataTable;
        }
    }
}
