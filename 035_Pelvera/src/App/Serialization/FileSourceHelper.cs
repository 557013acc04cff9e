/*
 * Prepares a source file to be read through OLE DB. BuildConnectionString chooses the provider and
 * extended properties from the file extension, and for text files it calls DetectEncoding to
 * decide whether to mark the character set as Unicode. It also rewrites tableName through its ref
 * parameter. ListSheets passes straight to ExcelImporter.
 */
using System;
using System.Collections.Generic;
using System.Text;
namespace  App.Serialization
{
    public static class FileSourceHelper
    {
        public static System.Collections.Generic.List<string> ListSheets(string filePath)
        {
            return ImportLibrary.ExcelImporter.Getsheets(filePath);
        }
        public static System.Text.Encoding DetectEncoding(string filePath)
        {
            // ASCII is what the method returns when the file cannot be opened or read.
            System.Text.Encoding _encoding = System.Text.Encoding.ASCII;
            try
            {
                using (System.IO.FileStream _stream = new System.IO.FileStream(filePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite))
                {
                    using (System.IO.StreamReader _reader = new System.IO.StreamReader(_stream, true))
                    {
                        // The reader reports an encoding from a byte order mark only after a read,
                        // hence the single Read call. A file without a mark reports the reader's
                        // default instead.
                        _reader.Read(); _encoding = _reader.CurrentEncoding;
                        _reader.Close();
                    }
                    _stream.Close();
                }
            }
            catch (Exception ex) { Diagnostics.LogManager.GetErrorLogWriter().WriteToLog("FileInfoFetcher", "DetectEncoding", ex.Message); }
            return _encoding;
        }
        public static string BuildConnectionString(string filePath, ref string tableName)
        {
            string _result = "";
            if (filePath.EndsWith(".xlsx", System.StringComparison.InvariantCultureIgnoreCase))
            {
                _result = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=\"" + filePath + "\";" + "Extended Properties=\"Excel 12.0;\"";
                // Excel sheets are addressed as tables with a trailing dollar sign, so Sheet1
                // becomes Sheet1$. A name that already ends in one is left as it is.
                if (!tableName.EndsWith("$"))
                {
                    tableName = tableName + "$";
                }
            }
            else
            {
                System.Text.StringBuilder _connectionString = new System.Text.StringBuilder("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=\"");
                if (filePath.EndsWith(".xls", System.StringComparison.InvariantCultureIgnoreCase))
                {
                    _connectionString.Append(filePath); _connectionString.Append("\";"); _connectionString.Append("Extended Properties=\"Excel 8.0;\"");
                    if (!tableName.EndsWith("$"))
                    {
                        tableName = tableName + "$";
                    }
                }
                else
                {
                    System.Text.Encoding _Encoding = DetectEncoding(filePath);
                    // UnicodeEncoding matches UTF-16 byte order marks; UTF-8 and the ASCII
                    // fallback take the plain text branch.
                    if (_Encoding is System.Text.UnicodeEncoding)
                    {
                        // For text files the folder is the data source and the file is the table.
                        // For example, C:\data\list.csv gives data source C:\data and tableName
                        // list.csv. The path must contain a backslash.
                        _connectionString.Append(filePath.Substring(0, filePath.LastIndexOf("\\")));
                        _connectionString.Append("\";"); _connectionString.Append("Extended Properties=\"Text;HDR=Yes;FMT=Delimited;CharacterSet=" + "Unicode;\"");
                        tableName = filePath.Substring(filePath.LastIndexOf("\\") + 1);
                    }
                    else
                    {
                        _connectionString.Append(filePath.Substring(0, filePath.LastIndexOf("\\")));
                        _connectionString.Append("\";" + "Extended Properties=\"Text;HDR=Yes;FMT=Delimited;\"");
                        tableName = filePath.Substring(filePath.LastIndexOf("\\") + 1);
                    }
                }

                _result = _connectionString.ToString();
            }
            return _result;
        }
    }
}
