/*
 * Provides helpers for reading spreadsheet and delimited text files through OLE DB. Sheet names
 * come from OpenXmlManager. BuildConnectionString picks a provider by file extension: ACE for
 * .xlsx and Jet for .xls, adding "$" to the sheet name as the table name. Any other extension goes
 * through DetectFileEncoding and gets a Jet text-driver connection on the file's folder.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;

namespace Support
{
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.Data;

    public static class ExcelHelper
    {
        public static List<string> GetSheetNames(string filePath)
        {
            return OpenXmlManager.Getsheets(filePath);
        }

        /// <summary>
        /// Returns the encoding that StreamReader settles on after reading one character. That is
        /// UTF-8 unless a byte order mark names another. ASCII comes back only when opening or
        /// reading fails, and the error is logged.
        /// </summary>
        public static System.Text.Encoding DetectFileEncoding(string path)
        {
            System.Text.Encoding mEncoding = System.Text.Encoding.ASCII;
            try
            {
                using (System.IO.FileStream myStream = new System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite))
                {
                    using (System.IO.StreamReader myReader = new System.IO.StreamReader(myStream, true))
                    {
                        // CurrentEncoding reflects the byte order mark only after a read, so this
                        // Read must come before it is taken.
                        myReader.Read();
                        mEncoding = myReader.CurrentEncoding;
                        myReader.Close();
                    }
                    myStream.Close();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("FileInfoFetcher", "DetectEncoding", ex.Message);
            }
            return mEncoding;
        }

        /// <summary>
        /// sheetName is both input and output. For example, "C:\data\in.xlsx" with "Sheet1" turns
        /// it into "Sheet1$", while "C:\data\in.csv" gives Data Source "C:\data" and sheetName
        /// "in.csv", whatever was passed.
        /// </summary>
        public static string BuildConnectionString(string sheetpath, ref string sheetName)
        {
            string myConnection;
            if (sheetpath.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                myConnection = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=\"" + sheetpath + "\";Extended Properties=\"Excel 12.0;\"";
                if (!sheetName.EndsWith("$"))
                {
                    sheetName = sheetName + "$";
                }
            }
            else
            {
                StringBuilder mBuilder = new StringBuilder("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=\"");
                if (sheetpath.EndsWith(".xls", StringComparison.InvariantCultureIgnoreCase))
                {
                    mBuilder.Append(sheetpath);
                    mBuilder.Append("\";Extended Properties=\"Excel 8.0;\"");
                    if (!sheetName.EndsWith("$"))
                    {
                        sheetName = sheetName + "$";
                    }
                }
                else
                {
                    System.Text.Encoding myEncoding = DetectFileEncoding(sheetpath);
                    // Only UTF-16 files (UnicodeEncoding) get CharacterSet=Unicode; UTF-8 and
                    // other encodings use the driver's default.
                    if (myEncoding is System.Text.UnicodeEncoding)
                    {
                        // The path must contain a backslash, because a LastIndexOf of -1 makes
                        // Substring throw. The text driver takes the folder as its source and the
                        // file name as the table.
                        mBuilder.Append(sheetpath.Substring(0, sheetpath.LastIndexOf("\\")));
                        mBuilder.Append("\";Extended Properties=\"Text;HDR=Yes;FMT=Delimited;CharacterSet=Unicode;\"");
                        sheetName = sheetpath.Substring(sheetpath.LastIndexOf("\\") + 1);
                    }
                    else
                    {
                        mBuilder.Append(sheetpath.Substring(0, sheetpath.LastIndexOf("\\")));
                        mBuilder.Append("\";Extended Properties=\"Text;HDR=Yes;FMT=Delimited;\"");
                        sheetName = sheetpath.Substring(sheetpath.LastIndexOf("\\") + 1);
                    }
                }
                myConnection = mBuilder.ToString();
            }
            return myConnection;
        }
    }
}
