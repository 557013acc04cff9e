/*
 * Helpers for reading spreadsheets and delimited text files through OLE DB, and for checking how a
 * file type is registered. The provider is chosen by file extension: .xlsx uses ACE 12.0, while
 * other spreadsheets and text files use Jet 4.0. GetSheetNames connects through
 * GetConnectionStringForExcel and lists worksheets from the schema. GenerateConnectionString also
 * turns the caller's sheet name into a table name and, for text files, calls DetectEncoding to
 * choose the Unicode character set. EnsureRegisteredOfficeDocument looks up the extension's
 * handler in the registry and matches its text against a list of words.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Data;
using System.Data.OleDb;
using System.Text;
using Microsoft.Win32;

using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;

namespace Pelvera.DocKIT
{
    public static partial class FileInfoFetcher
    {
        public static List<string> GetSheetNames(string absoluteExcelFilePath)
        {
            OleDbConnection con = null;
            string sheetName;
            string conString = GetConnectionStringForExcel(absoluteExcelFilePath);
            List<string> lstSheetNames = new List<string>();
            // The connection is built before the try, so a constructor failure skips the finally;
            // errors from Open or GetSchema still propagate, but only after the finally closes and
            // disposes it.
            con = new OleDbConnection(conString);
            try
            {
                con.Open();
                DataTable dtbl = con.GetSchema("Tables");

                foreach (DataRow rw in dtbl.Rows)
                {
                    sheetName = rw["TABLE_NAME"].ToString();
                    // Names may come back wrapped in single quotes, as in 'Q1 Data$'; stripping
                    // them first lets the trailing $ test see the real end of the name.
                    if (sheetName.StartsWith("'"))
                    {
                        sheetName = sheetName.Substring(1);
                    }

                    if (sheetName.EndsWith("'"))
                    {
                        sheetName = sheetName.Substring(0, sheetName.Length - 1);
                    }

                    // Only entries ending in $ are kept, with the $ removed, so 'Q1 Data$' becomes
                    // Q1 Data and Sheet1$ becomes Sheet1; all other entries are dropped.
                    if (sheetName.EndsWith("$"))
                    {
                        lstSheetNames.Add(sheetName.Substring(0, sheetName.Length - 1));
                    }
                }
            }
            finally
            {
                if (con != null)
                {
                    if (con.State == ConnectionState.Open)
                        con.Close();

                    con.Dispose();
                    con = null;
                }
            }

            return lstSheetNames;
        }

        /// <summary>
        /// To identify the encoding used in the file
        /// </summary>
        /// <param name="filePath">Absolute file path</param>
        /// <returns>
        /// Encoding used in the file is returned.If it is not able to find the encoding used
        /// then ASCII encoding (default encoding) is returned as encoding used
        /// </returns>
        public static Encoding DetectEncoding(string filePath)
        {
            // Returned only when opening or reading throws; the exception message is logged and
            // swallowed.
            Encoding encoding = Encoding.ASCII;

            try
            {
                // ReadWrite sharing lets the file be read while another process still has it open
                // for writing.
                using (FileStream fileStrm = new FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                {
                    // The true argument makes the reader look for a byte order mark, and detection
                    // happens on the first Read, so CurrentEncoding is read after it. With no
                    // mark, or with an empty file, the reader keeps its own UTF-8 default.
                    using (StreamReader reader = new StreamReader(fileStrm, true))
                    {
                        reader.Read();

                        encoding = reader.CurrentEncoding;

                        reader.Close();
                    }
                    fileStrm.Close();
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("FileInfoFetcher", "DetectEncoding", e.Message);
            }
            return encoding;
        }

        /// <summary>
        /// Generates connection string for excel
        /// </summary>
        /// <param name="absoluteFilePath">Connection string is generated for the file specified in this path</param>
        public static string GetConnectionStringForExcel(string absoluteFilePath)
        {
            string connectionString;
            // The extension test ignores case. The path is wrapped in double quotes inside Data
            // Source.
            if (absoluteFilePath.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
                connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=\"" + absoluteFilePath
                                 + "\";Extended Properties=\"Excel 12.0;\"";
            else
                connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=\"" + absoluteFilePath
                                 + "\";Extended Properties=\"Excel 8.0;\"";
            return connectionString;
        }

        /// <summary>
        /// Generates OleDb compatible connection string to querry the data from the file specified
        /// </summary>
        /// <param name="filePath">File from which the data is to be accessed</param>
        /// <param name="sheetName">Sheet/table is returned in this argument</param>
        /// <returns>First Sheet/Table is returned on successful connection string generation
        /// Empty string is returned if the file is not as per the expected file format
        /// </returns>
        public static string GenerateConnectionString(string filePath, ref string sheetName)
        {
            // sheetName is both input and output: for spreadsheets it becomes a table name, and
            // for text files it is replaced by the file name.
            string connectionString = "";

            if (filePath.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                connectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=\""
                                    + filePath + "\";Extended Properties=\"Excel 12.0;\"";

                // Worksheet tables are addressed with a trailing $, so Sheet1 becomes Sheet1$,
                // while a name already ending in $ is left as is.
                if(!sheetName.EndsWith("$"))
                {
                    sheetName = sheetName + "$";
                }

            }
            else
            {
                StringBuilder conStringBuilder = new StringBuilder("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=\"");
                // Only .xls stays a spreadsheet here; any other extension falls through to the
                // delimited text branch.
                if (filePath.EndsWith(".xls", StringComparison.InvariantCultureIgnoreCase))
                {
                    conStringBuilder.Append(filePath);
                    conStringBuilder.Append("\";Extended Properties=\"Excel 8.0;\"");

                    if(!sheetName.EndsWith("$"))
                    {
                        sheetName = sheetName + "$";
                    }

                }
                else
                {
                    Encoding encoding = DetectEncoding(filePath);

                    // UnicodeEncoding covers UTF-16 in either byte order; a UTF-8 file takes the
                    // plain branch, with or without a byte order mark.
                    if (encoding is UnicodeEncoding)
                    {
                        // The text driver's data source is the folder, meaning everything before
                        // the last backslash, and the file becomes the table: for dir\in.csv, Data
                        // Source is dir and sheetName becomes in.csv. HDR=Yes treats the first
                        // line as column names.
                        conStringBuilder.Append(filePath.Substring(0, filePath.LastIndexOf("\\")));

                        conStringBuilder.Append("\";Extended Properties=\"Text;HDR=Yes;FMT=Delimited;CharacterSet=Unicode;\"");

                        sheetName = filePath.Substring(filePath.LastIndexOf("\\") + 1);
                    }
                    else
                    {
                        conStringBuilder.Append(filePath.Substring(0, filePath.LastIndexOf("\\")));

                        conStringBuilder.Append("\";Extended Properties=\"Text;HDR=Yes;FMT=Delimited;\"");

                        sheetName = filePath.Substring(filePath.LastIndexOf("\\") + 1);
                    }
                }

                connectionString = conStringBuilder.ToString();
            }

            return connectionString;
        }

        public static bool EnsureRegisteredOfficeDocument(string filePath)
        {
            string appPath = string.Empty;
            string fileExtn = string.Empty;
            string handler = string.Empty;
            RegistryKey rootKey = null, appKey = null;

            bool isOfficeReg = false;

            try
            {
                FileInfo fInfo = new FileInfo(filePath);

                // A path with no existing file returns false without any registry lookup.
                if (fInfo.Exists == true)
                {
                    fileExtn = fInfo.Extension;

                    // The extension key's default value names a handler key, and that key's
                    // default value is the text tested below. If either key or value is missing,
                    // the resulting exception is caught, logged, and the method returns false.
                    rootKey = Registry.ClassesRoot.OpenSubKey(fileExtn);
                    handler = rootKey.GetValue("").ToString();

                    appKey = Registry.ClassesRoot.OpenSubKey(handler);
                    appPath = appKey.GetValue("").ToString();

                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "EnsureRegisteredOfficeDocument", appPath);

                    // A case-insensitive match on any one of the listed words counts as
                    // registered, so the order of the checks does not change the result.
                    if(appPath.IndexOf("Microsoft", StringComparison.InvariantCultureIgnoreCase) >= 0)
                    {
                        isOfficeReg = true;
                    }
                    else if (appPath.IndexOf("Office", StringComparison.InvariantCultureIgnoreCase) >= 0)
                    {
                        isOfficeReg = true;
                    }
                    else if (appPath.IndexOf("Word", StringComparison.InvariantCultureIgnoreCase) >= 0)
                    {
                        isOfficeReg = true;
                    }
                    else if (appPath.IndexOf("Excel", StringComparison.InvariantCultureIgnoreCase) >= 0)
                    {
                        isOfficeReg = true;
                    }
                    else if (appPath.IndexOf("PowerPoint", StringComparison.InvariantCultureIgnoreCase) >= 0)
                    {
                        isOfficeReg = true;
                    }
                }
            }
            catch (Exception ex)
            {
                isOfficeReg = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "EnsureRegisteredOfficeDocument", ex.Message);
            }
            finally
            {
                // Both keys are closed whether the lookup succeeded or failed.
                if (rootKey != null)
                {
                    rootKey.Close();
                    rootKey = null;
                }

                if (appKey != null)
                {
                    appKey.Close();
                    appKey = null;
                }
            }
            return isOfficeReg;
        }
    }
}
