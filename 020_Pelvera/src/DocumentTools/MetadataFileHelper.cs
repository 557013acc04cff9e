/*
 * Reads metadata files, delimited text or .xlsx sheets, into one static DataTable that every
 * caller shares. It also builds Jet and ACE OLE DB connection strings, detects text encodings and
 * checks how a file extension is registered. A load call records the file path and sheet name,
 * builds columns from the header and stores the data row count. LoadMetadataPage then reuses that
 * path and sheet to fill the table with one page of rows. Text lines are split by
 * ParseDelimitedLine with the configured delimiter, or a comma. Since all state is static, each
 * load or page changes what earlier callers of GetMetadataTable see.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using Pelvera.Windows.Application;
using System.Web;

namespace DocumentTools
{
    public static class MetadataFileHelper
    {
        /// <summary>
        /// Recreated by each parse and text load, so the delimiter is read from the options every
        /// time.
        /// </summary>
        private static DelimitedOptions m_DelimitedOptions;
        /// <summary>
        /// Data row count of the last successful load; a failed load or a page read leaves it
        /// unchanged.
        /// </summary>
        private static long m_TotalRows = 0;
        private static string m_FilePath;
        private static string m_SheetName;
        /// <summary>
        /// The table that every load and page fills and GetMetadataTable returns. Text loads clear
        /// and refill this same instance, while .xlsx loads assign a new table from OpenXmlManager,
        /// so a reference taken earlier keeps the old object.
        /// </summary>
        private static System.Data.DataTable m_ParsedDataTable = new System.Data.DataTable();

        /// <summary>
        /// Sheet names come straight from OpenXmlManager.Getsheets for the given file.
        /// </summary>
        public static List<string> GetSheetNames(string filePath)
        {
            return Pelvera.Windows.Application.Data.OpenXmlManager.Getsheets(filePath);
        }
        public static string[] ParseDelimitedLine(string line)
        {
            // Stays null if parsing throws, for example on a null line, because the catch only
            // logs.
            string[] values = null;
            string[] separators = new string[1];
            try
            {
                string trimmedLine = line.Trim();
                m_DelimitedOptions = new DelimitedOptions();
                string delimiter = m_DelimitedOptions.JetTextDelimiter;
                if (delimiter == string.Empty)
                    delimiter = ",";
                separators[0] = delimiter;
                // A line with no double quote is split on the delimiter and each field trimmed; a
                // line ending in the delimiter then gives an empty last field.
                if (trimmedLine.Contains('"'))
                {
                    // Quote-aware scan: a lone quote toggles inQuotes, a doubled quote inside
                    // quotes adds one literal quote, and a delimiter ends a field only outside
                    // quotes. Fields built here are not trimmed.
                    bool inQuotes = false, fieldEnded = false;
                    char previousChar = '\0';
                    List<string> fields = new List<string>();
                    string currentValue = string.Empty;
                    int length = trimmedLine.Length;
                    int processedCount = 0;
                    for (int index = 0; index < length; index++)
                    {
                        processedCount++;
                        char currentChar = trimmedLine[index];
                        if (currentChar == '"')
                        {
                            // A quote followed by another quote is skipped, and the second, seeing
                            // a quote before it, adds a literal quote when inside quotes. For
                            // "a""b", the opening quote sets inQuotes, a is kept, the pair yields
                            // one quote, b is kept and the closing quote clears inQuotes, giving
                            // a"b.
                            if ((index >= (length - 1) ||
                                trimmedLine[index + 1] != currentChar))
                            {
                                if (previousChar != currentChar)
                                {
                                    inQuotes = !inQuotes;
                                }
                                else if (inQuotes)
                                {
                                    if (String.IsNullOrEmpty(currentValue))
                                        currentValue = currentChar.ToString();
                                    else
                                        currentValue += currentChar;
                                }
                            }
                        }
                        else if (currentChar.ToString() == delimiter)
                        {
                            // Each character is compared alone, so only a one-character delimiter
                            // can match. With a comma, "x,y",z gives x,y and z, because the first
                            // comma falls inside quotes.
                            if (inQuotes == false)
                                fieldEnded = true;
                            else
                            {
                                if (String.IsNullOrEmpty(currentValue))
                                    currentValue = currentChar.ToString();
                                else
                                    currentValue += currentChar;
                            }
                        }
                        else if (String.IsNullOrEmpty(currentValue))
                            currentValue = currentChar.ToString();
                        else
                            currentValue += currentChar;
                        // The last character also closes the current field. If that character is a
                        // delimiter, this same step ends the field, so a trailing delimiter gives
                        // no empty last field here.
                        if (fieldEnded || processedCount == length)
                        {
                            fields.Add(currentValue);
                            currentValue = string.Empty;
                            fieldEnded = false;
                        }
                        previousChar = currentChar;
                    }
                    values = fields.ToArray();
                }
                else
                {
                    values = trimmedLine.Trim().Split(separators, System.StringSplitOptions.None).Select(entity => entity.Trim()).ToArray();
                }
            }
            catch (Exception e) { Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("FileInfoFetcher", "GetEntityValues", e.Message); }
            return values;
        }

        public static System.Text.Encoding DetectFileEncoding(string filePath)
        {
            // ASCII comes back only when opening or reading the file fails.
            System.Text.Encoding encoding = System.Text.Encoding.ASCII;
            try
            {
                using (System.IO.FileStream stream = new System.IO.FileStream(filePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite))
                {
                    // The reader detects a byte order mark only once it reads, so one Read is
                    // needed before CurrentEncoding is meaningful. A file without a mark reports
                    // the reader's default UTF-8.
                    using (System.IO.StreamReader reader = new System.IO.StreamReader(stream, true))
                    {
                        reader.Read();
                        encoding = reader.CurrentEncoding;
                        reader.Close();
                    }
                    stream.Close();
                }
            }
            catch (Exception e) { Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("FileInfoFetcher", "DetectEncoding", e.Message); }
            return encoding;
        }

        /// <summary>
        /// A name ending in .xlsx, in any case, gets the ACE 12.0 provider with Excel 12.0; any
        /// other name gets Jet 4.0 with Excel 8.0.
        /// </summary>
        public static string BuildExcelConnectionString(string filePath)
        {
            if (filePath.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
                return "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=\"" + filePath + "\";Extended Properties=\"Excel 12.0;\"";
            else
                return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=\"" + filePath + "\";Extended Properties=\"Excel 8.0;\"";
        }

        /// <summary>
        /// The Jet text provider takes a folder as Data Source and the file as the table, so the
        /// path is split at its last backslash. C:\data\items.csv gives Data Source C:\data and
        /// fileName items.csv. A path without a backslash makes Substring throw. HDR=Yes makes the
        /// first line the header.
        /// </summary>
        public static string BuildTextConnectionString(string filePath, ref string fileName)
        {
            System.Text.StringBuilder connectionString = new System.Text.StringBuilder("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=\"");
            System.Text.Encoding encoding = DetectFileEncoding(filePath);
            // UnicodeEncoding means a UTF-16 byte order mark was found, such as the one
            // Encoding.Unicode writes in BatchItemDataSource's save methods; only then is
            // CharacterSet=Unicode added.
            if (encoding is System.Text.UnicodeEncoding)
            {
                connectionString.Append(filePath.Substring(0, filePath.LastIndexOf("\\")));
                connectionString.Append("\";Extended Properties=\"Text;HDR=Yes;FMT=Delimited;CharacterSet=Unicode;\"");
                fileName = filePath.Substring(filePath.LastIndexOf("\\") + 1);
            }
            else
            {
                connectionString.Append(filePath.Substring(0, filePath.LastIndexOf("\\")));
                connectionString.Append("\";Extended Properties=\"Text;HDR=Yes;FMT=Delimited;\"");
                fileName = filePath.Substring(filePath.LastIndexOf("\\") + 1);
            }
            return connectionString.ToString();
        }

        /// <summary>
        /// Reads the default value of the extension's key under HKEY_CLASSES_ROOT to get a type key
        /// name, then reads that key's default value as a description. Returns true if the
        /// description contains any of the five words tested below, ignoring case. A missing file
        /// gives false; a missing key or value throws inside the try, which is logged and also
        /// gives false.
        /// </summary>
        public static bool IsOfficeDocumentRegistered(string filePath)
        {
            string typeDescription = string.Empty, extension = string.Empty, progId = string.Empty;
            Microsoft.Win32.RegistryKey extensionKey = null, typeKey = null;
            bool registered = false;
            try
            {
                System.IO.FileInfo fileInfo = new System.IO.FileInfo(filePath);
                if (fileInfo.Exists)
                {
                    extension = fileInfo.Extension;
                    extensionKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(extension);
                    progId = extensionKey.GetValue("").ToString();
                    typeKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(progId);
                    typeDescription = typeKey.GetValue("").ToString();
                    // The description is logged on every lookup that reaches here, not only on
                    // errors.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "EnsureRegisteredOfficeDocument", typeDescription);
                    if (typeDescription.IndexOf("Microsoft", StringComparison.InvariantCultureIgnoreCase) >= 0)
                        registered = true;
                    else if (typeDescription.IndexOf("Office", StringComparison.InvariantCultureIgnoreCase) >= 0)
                        registered = true;
                    else if (typeDescription.IndexOf("Word", StringComparison.InvariantCultureIgnoreCase) >= 0)
                        registered = true;
                    else if (typeDescription.IndexOf("Excel", StringComparison.InvariantCultureIgnoreCase) >= 0)
                        registered = true;
                    else if (typeDescription.IndexOf("PowerPoint", StringComparison.InvariantCultureIgnoreCase) >= 0)
                        registered = true;
                }
            }
            catch (Exception e)
            {
                registered = false;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Product", "EnsureRegisteredOfficeDocument", e.Message);
            }
            finally
            {
                // Both keys are closed here even when the lookup stopped part-way.
                if (extensionKey != null)
                {
                    extensionKey.Close();
                    extensionKey = null;
                }
                if (typeKey != null)
                {
                    typeKey.Close();
                    typeKey = null;
                }
            }
            return registered;
        }

        /// <summary>
        /// Uses the path and sheet already stored through MetadataFilePath and MetadataSheetName,
        /// so those setters or the three-argument overload must run first. A null path counts as
        /// missing, since File.Exists returns false. Missing files and .xls are errors, .xlsx goes
        /// to OpenXmlManager, and every other extension is parsed as delimited text. Errors are
        /// thrown as a plain Exception.
        /// </summary>
        public static bool LoadMetadataTable()
        {
            bool error = false;
            long rowCount = 0;
            string headerLine = string.Empty;
            string[] columnNames = null;
            string errorMessage = string.Empty;
            m_ParsedDataTable.Columns.Clear();
            m_ParsedDataTable.Rows.Clear();
            if (!System.IO.File.Exists(m_FilePath))
            {
                error = true;
                errorMessage = "Unable to locate / access the metadata file.";
            }
            else if (m_FilePath.EndsWith(".xls", StringComparison.InvariantCultureIgnoreCase))
            {
                // EndsWith(".xls") does not match .xlsx, so .xlsx files pass on to the next
                // branch.
                error = true;
                errorMessage = "DocKIT supports csv, txt, xlsx file formats only. Select a different file.";
            }
            else if (m_FilePath.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // Replaces the shared table with the one OpenXmlManager builds with start and
                    // count arguments of 1 and 1, then gets the row count from a separate call.
                    m_ParsedDataTable = Pelvera.Windows.Application.Data.OpenXmlManager.GetExtractedMetadataTable(m_FilePath,
                        m_SheetName, 1, 1, ref errorMessage);

                    rowCount = Pelvera.Windows.Application.Data.OpenXmlManager.GetRowCount(m_FilePath, m_SheetName, ref errorMessage);

                }
                catch (Exception e)
                {
                    error = true;
                    errorMessage = e.Message;
                }
            }
            else
            {
                try
                {
                    m_DelimitedOptions = new DelimitedOptions();
                    string delimiter = m_DelimitedOptions.JetTextDelimiter;
                    if (delimiter == string.Empty)
                        delimiter = ",";
                    // Only the first line supplies column names; a null or empty first line is
                    // reported as having no metadata columns.
                    headerLine = ReadLineAt(m_FilePath, 0);
                    if (!String.IsNullOrEmpty(headerLine))
                    {
                        columnNames = ParseDelimitedLine(headerLine);
                        foreach (string columnName in columnNames)
                        {
                            // Each parsed name becomes a string column; a repeated name makes
                            // Columns.Add throw, and the catch turns that into the error.
                            m_ParsedDataTable.Columns.Add(columnName);
                        }
                    }
                    else
                    {
                        error = true;
                        errorMessage = "No metadata columns found in file";
                    }
                    // Counts every line after the header, blank lines included; a header plus 3
                    // data lines gives 3.
                    rowCount = CountDataRows(m_FilePath);
                }
                catch (Exception e)
                {
                    error = true;
                    errorMessage = e.Message;
                }
            }
            // Column names are HTML-decoded after loading, so encoded headers such as &amp; become
            // their plain characters.
            if (!error && m_ParsedDataTable != null && !error)
            {
                foreach (System.Data.DataColumn column in m_ParsedDataTable.Columns)
                {
                    column.ColumnName = System.Web.HttpUtility.HtmlDecode(column.ColumnName);
                }
                // A load that ends with no columns at all is also an error.
                if (m_ParsedDataTable.Columns.Count == 0)
                {
                    error = true;
                    errorMessage = "No metadata columns found in file";
                }
            }

            // m_TotalRows changes only when no error occurred.
            if (error)
                throw new Exception(errorMessage);
            else
                m_TotalRows = rowCount;
            return true;
        }

        /// <summary>
        /// Loads like the parameterless overload, but first stores filePath and sheetName, which
        /// stay set for LoadMetadataPage even when the load fails. An empty file is not reported
        /// separately: ReadLineAt gives null, ParseDelimitedLine returns null, and the foreach
        /// throws, so the message comes from that exception. A result with no columns is not
        /// treated as an error.
        /// </summary>
        public static bool LoadMetadataTable(string filePath, string sheetName, bool reset)
        {
            bool error = false;
            long rowCount = 0;
            string headerLine = string.Empty;
            string[] columnNames = null;
            string errorMessage = string.Empty;
            m_ParsedDataTable.Columns.Clear();
            m_ParsedDataTable.Rows.Clear();
            m_FilePath = filePath;
            m_SheetName = sheetName;
            if (!System.IO.File.Exists(m_FilePath))
            {
                error = true;
                errorMessage = "Unable to locate / access the metadata file.";
            }
            else if (m_FilePath.EndsWith(".xls", StringComparison.InvariantCultureIgnoreCase))
            {
                error = true;
                errorMessage = "DocKIT supports csv, txt, xlsx file formats only. Select a different file.";
            }
            else if (m_FilePath.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    m_ParsedDataTable = Pelvera.Windows.Application.Data.OpenXmlManager.GetExtractedMetadataTable(m_FilePath, m_SheetName, 1, 1, ref errorMessage);

                    rowCount = Pelvera.Windows.Application.Data.OpenXmlManager.GetRowCount(m_FilePath, m_SheetName, ref errorMessage);
                }
                catch (Exception e)
                {
                    error = true;
                    errorMessage = e.Message;
                }
            }
            else
            {
                try
                {
                    m_DelimitedOptions = new DelimitedOptions();
                    string delimiter = m_DelimitedOptions.JetTextDelimiter;
                    if (delimiter == string.Empty)
                        delimiter = ",";
                    headerLine = ReadLineAt(m_FilePath, 0);
                    columnNames = ParseDelimitedLine(headerLine);
                    foreach (string columnName in columnNames)
                    {
                        m_ParsedDataTable.Columns.Add(columnName);
                    }
                    rowCount = CountDataRows(m_FilePath);
                }
                catch (Exception e)
                {
                    error = true;
                    errorMessage = e.Message;
                }
            }
            if (!error && m_ParsedDataTable != null && !error)
            {
                foreach (System.Data.DataColumn column in m_ParsedDataTable.Columns)
                {
                    column.ColumnName = System.Web.HttpUtility.HtmlDecode(column.ColumnName);
                }
            }

            if (error)
                throw new Exception(errorMessage);
            else
                m_TotalRows = rowCount;
            return true;
        }

        /// <summary>
        /// Fills the shared table with one page using the stored path and sheet, so a load must
        /// have set them first. startIndex is the zero-based data row and count the number of rows
        /// wanted. A missing file is thrown as an error, and the table is not touched.
        /// </summary>
        public static void LoadMetadataPage(int startIndex, int count)
        {
            string errorMessage = "";
            bool error = false;
            string filePath = m_FilePath;
            string sheetName = m_SheetName;
            if (!System.IO.File.Exists(filePath))
            {
                errorMessage = string.Format("Unable to locate / access {0}", filePath);
                error = true;
            }
            else if (filePath.EndsWith(".xlsx", StringComparison.InvariantCultureIgnoreCase))
            {
                m_ParsedDataTable.Rows.Clear();
                // For xlsx a start of 0 reads from sheet row 2 and a start of 50 from sheet row 52.
                startIndex = startIndex + 1;
                // On the first page the header is fetched as during loading, and the page call
                // below then assigns the table again.
                if (startIndex == 1)
                {
                    m_ParsedDataTable.Columns.Clear();
                    m_ParsedDataTable = Pelvera.Windows.Application.Data.OpenXmlManager.GetExtractedMetadataTable(filePath, sheetName, 1, 1, ref errorMessage);
                }
                m_ParsedDataTable = Pelvera.Windows.Application.Data.OpenXmlManager.GetExtractedMetadataTable(filePath, sheetName, startIndex + 1, count, ref errorMessage);
            }
            else
            {
                if (m_ParsedDataTable != null)
                {
                    // Columns are rebuilt from the header for every page, so F columns added for
                    // an earlier page do not carry over.
                    m_ParsedDataTable.Rows.Clear();
                    m_ParsedDataTable.Columns.Clear();
                    string headerLine = ReadLineAt(filePath, 0);
                    string[] columnNames = ParseDelimitedLine(headerLine);
                    m_DelimitedOptions = new DelimitedOptions();
                    string delimiter = m_DelimitedOptions.JetTextDelimiter;
                    if (delimiter == string.Empty)
                        delimiter = ",";
                    foreach (string columnName in columnNames)
                        m_ParsedDataTable.Columns.Add(columnName.Trim('"'));
                    IEnumerable<int> rowNumbers = Enumerable.Range(startIndex + 1, count);
                    // ReadRowsByNumber tests every line index of the whole file against the range,
                    // so each page reads the file from its start.
                    IEnumerable<string> lines = ReadRowsByNumber(filePath, rowNumbers);
                    {
                        foreach (string line in lines)
                        {
                            try
                            {
                                string[] values = ParseDelimitedLine(line);
                                if (values != null)
                                {
                                    // Extra values get columns named F plus the zero-based column
                                    // index; with 3 header columns, a line of 5 values adds F3 and
                                    // F4. A line with fewer values leaves the remaining columns
                                    // DBNull.
                                    if (values.Count() > m_ParsedDataTable.Columns.Count)
                                    {
                                        for (int columnIndex = m_ParsedDataTable.Columns.Count; columnIndex < values.Count(); columnIndex++)
                                        {
                                            string extraColumnName = "F" + columnIndex;
                                            if (!m_ParsedDataTable.Columns.Contains(extraColumnName))
                                                m_ParsedDataTable.Columns.Add(new System.Data.DataColumn(extraColumnName));
                                        }
                                    }
                                    // A line that fails to parse or add is logged with its text
                                    // and skipped, and the rest of the page still loads.
                                    m_ParsedDataTable.Rows.Add(values);
                                }
                            }
                            catch (Exception e) { Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("FileInfoFetcher", "ReadMetadataFileAsPage", new object[] { "Parsing problem", line, e.Message }); }
                        }
                    }
                }
            }
            if (error)
                throw new Exception(errorMessage);
        }

        /// <summary>
        /// File.ReadLines streams the file line by line; the first line is taken as the header and
        /// left out of the count.
        /// </summary>
        public static int CountDataRows(string filePath)
        {
            return File.ReadLines(filePath).Skip(1).Count();
        }
        /// <summary>
        /// Returns null when the file has no line at lineIndex, which includes index 0 of an empty
        /// file.
        /// </summary>
        internal static string ReadLineAt(string filePath, int lineIndex)
        {
            return File.ReadLines(filePath).ElementAtOrDefault(lineIndex);
        }
        /// <summary>
        /// Lazy: the file is opened only when the result is enumerated, and indices are zero-based
        /// with the header at 0.
        /// </summary>
        public static IEnumerable<string> ReadRowsByNumber(string filePath, IEnumerable<int> rowNumbers)
        {
            return File.ReadLines(filePath).Where((line, index) => rowNumbers.Contains(index));
        }
        /// <summary>
        /// Lazy as well; yields every line after the header.
        /// </summary>
        internal static IEnumerable<string> ReadDataRows(string filePath)
        {
            return File.ReadLines(filePath).Skip(1);
        }
        /// <summary>
        /// Returns the shared instance itself, so later text loads and pages change its rows and
        /// columns, while .xlsx loads store a new table in the field.
        /// </summary>
        public static System.Data.DataTable GetMetadataTable()
        {
            return m_ParsedDataTable;
        }

        /// <summary>
        /// Row count from the last successful load; LoadMetadataPage does not update it.
        /// </summary>
        public static long RowCount
        {
            get
            {
                return m_TotalRows;
            }
            set
            {
                m_TotalRows = value;
            }
        }
        /// <summary>
        /// The path that every load and page call uses; setting it and then calling the
        /// parameterless LoadMetadataTable replaces the three-argument overload.
        /// </summary>
        public static string MetadataFilePath
        {
            get
            {
                return m_FilePath;
            }
            set
            {
                m_FilePath = value;
            }
        }
        public static string MetadataSheetName
        {
            get
            {
                return m_SheetName;
            }
            set
            {
                m_SheetName = value;
            }
        }
    }
}
