/*
 * Keeps a table of document-library items to process again, fills it from an XML record of
 * processed items, and writes the included rows to a delimited text file. The constructor fixes
 * the column schema. ReadProcessedItemsDetails streams the XML at ProcessedItemFilePath and adds
 * one row for each distribution element whose file counts show transfer-limit files or files left
 * over. Add, Update and Remove edit single rows, and Save writes every row whose include flag is
 * true to FileName. Full and paged reads hand this object to DataFileReader along with the OLE DB
 * connection, adapter and reader objects held in its properties, and CloseConnection releases the
 * connection and adapter.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;

using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Data;
using TextReader = Pelvera.Windows.Application.Data.TextReader;


namespace Pelvera.XPlica.Exporting.Model
{
    public class ItemsToReimport : IDataFilePageable, IDataFileReadable
    {
        /// <summary>
        /// The one table that every method reads and edits. The ContentTable setter can replace it,
        /// and after that the schema is whatever the new table carries.
        /// </summary>
        private System.Data.DataTable _itemsToReimportTable;
        /// <summary>
        /// Read checks this flag; while it is true, Read returns true without calling
        /// DataFileReader again.
        /// </summary>
        private bool _isDataRead = false;
        /// <summary>
        /// Path of the processed-items XML read by ReadProcessedItemsDetails, exposed as
        /// ProcessedItemFilePath; if it is empty, that method returns false without reading.
        /// </summary>
        private string _filePath = string.Empty;
        /// <summary>
        /// Output path used by Save and exposed as FileName; if it is empty, Save returns without
        /// touching any file.
        /// </summary>
        private string _itemPath = string.Empty;
        private string _itemActivityPath = string.Empty;
        /// <summary>
        /// Set from outside through the Connection and Adapter properties; CloseConnection disposes
        /// both and sets them back to null.
        /// </summary>
        OleDbConnection _connection;
        OleDbDataAdapter _adapter;
        /// <summary>
        /// Passed to the constructor; ReadProcessedItemsDetails adds rows only when it differs from
        /// XPlicaList.TaskInventory.
        /// </summary>
        private string _taskType = String.Empty;
        OpenXmlManager _openXMLManager;
        TextReader _textReader;
        private string _activityLogPath = string.Empty;
        private string _sheetName = string.Empty;
        /// <summary>
        /// Builds the fixed column schema in the order shown, which is the table's column order;
        /// Save writes its columns in an order of its own. The hidden-row column auto-increments,
        /// so a row added without an explicit number gets the next one in sequence.
        /// </summary>
        internal ItemsToReimport(string taskType)
        {
            _taskType = taskType;
            _itemsToReimportTable = new System.Data.DataTable();
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.HiddenRowColumnName, typeof(Int32)));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.IncludeColumnName, typeof(bool)));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.DestinationIndexColumnName, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourcePathColumnName, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.DestinationPathColumnName, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceFilesCount, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourcePumFilesCount, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceDmmFilesCount, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceVersionColumnName, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.DestinationVersionColumnName, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.FailedFilesColumnName, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.PendingFilesColumnName, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.ReimportRemarksColumnName, typeof(string)));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceNumberOfVersions, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceSize, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceSizeInBytes, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceReviewStatus, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceCompliancePolicy, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceCompliancePolicyHold, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceRetentionLabel, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourcePreservation, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceRetentionLabelString, typeof(string), "", MappingType.Hidden));
            _itemsToReimportTable.Columns.Add(new DataColumn(XPlicaList.SourceRetentionPolicyString, typeof(string), "", MappingType.Hidden));
            // With seed 1 and step 1, the first auto-numbered row gets 1 and the next gets 2,
            // unless a caller sets the value itself, as both Add overloads do.
            _itemsToReimportTable.Columns[XPlicaList.HiddenRowColumnName].AutoIncrement = true;
            _itemsToReimportTable.Columns[XPlicaList.HiddenRowColumnName].AutoIncrementSeed = 1;
            _itemsToReimportTable.Columns[XPlicaList.HiddenRowColumnName].AutoIncrementStep = 1;
            
        }

        public DataTable ContentTable
        {
            get
            {
                return _itemsToReimportTable;
            }
            set
            {
                _itemsToReimportTable = value;
            }
        }

        public string FileName
        {
            get
            {
                return _itemPath;
            }
            set
            {
                _itemPath = value;
            }
        }

        public string SheetName
        {
            get
            {
                return _sheetName;
            }
            set
            {
                _sheetName = value;
            }
        }

        public string ActivityLogPath
        {
            get
            {
                return _activityLogPath;
            }
            set
            {
                _activityLogPath = value;
            }
        }

        public string ProcessedItemFilePath
        {
            get
            {
                return _filePath;
            }
            set
            {
                _filePath = value;
            }
        }

        /// <summary>
        /// Looks up a row keyed on (sourcePath, destinationPath) through the table's primary key.
        /// If a row is found, nothing changes and the method returns false. Otherwise it appends a
        /// new row and returns true. The new row is numbered one past the hidden-row value of the
        /// last row, not one past the row count: with rows numbered 1, 2 and 5, the new row gets 6.
        /// </summary>
        public bool Add(bool doesInclude, string sourceIndex, string sourcePath, string destinationPath, string version, string actionResult, string actionRemarks, string actionStatus)
        {
            DataRow dataRow = _itemsToReimportTable.Rows.Find(new object[] { sourcePath, destinationPath });
            double rowCount = _itemsToReimportTable.Rows.Count;
            // An empty table starts numbering at 1, the same as the auto-increment seed.
            if (rowCount == 0)
            {
                rowCount = 1;
            }
            else
            {
                rowCount = Convert.ToDouble(_itemsToReimportTable.Rows[_itemsToReimportTable.Rows.Count - 1][XPlicaList.HiddenRowColumnName]) + 1; //This is done to maintain sequence number even in case of deletion of rows
            }

            if (dataRow == null)
            {
                dataRow = _itemsToReimportTable.NewRow();
                dataRow[XPlicaList.HiddenRowColumnName] = rowCount;
                dataRow[XPlicaList.IncludeColumnName] = doesInclude;
                dataRow[XPlicaList.IndexColumnName] = sourceIndex;
                dataRow[XPlicaList.SourceUrlColumnName] = sourcePath;
                dataRow[XPlicaList.DestinationPathColumnName] = destinationPath;
                dataRow[XPlicaList.VersionColumnName] = version;
                dataRow[XPlicaList.MigrationResultColumnName] = actionResult;
                dataRow[XPlicaList.ResultDetailsColumnName] = actionRemarks;
                dataRow[XPlicaList.MigrationStatusColumnName] = actionStatus;

                _itemsToReimportTable.Rows.Add(dataRow);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Works like the overload above, but the lookup key is destinationPath alone and the
        /// source column is never set.
        /// </summary>
        public bool Add(bool doesInclude, string sourceIndex, string destinationPath, string version, string actionResult, string actionRemarks, string actionStatus)
        {
            DataRow dataRow = _itemsToReimportTable.Rows.Find(new object[] {  destinationPath});
            double rowCount = _itemsToReimportTable.Rows.Count;
            if (rowCount == 0)
            {
                rowCount = 1;
            }
            else
            {
                rowCount = Convert.ToDouble(_itemsToReimportTable.Rows[_itemsToReimportTable.Rows.Count - 1][XPlicaList.HiddenRowColumnName]) + 1; //This is done to maintain sequence number even in case of deletion of rows
            }

            if (dataRow == null)
            {
                dataRow = _itemsToReimportTable.NewRow();
                dataRow[XPlicaList.HiddenRowColumnName] = rowCount;
                dataRow[XPlicaList.IncludeColumnName] = doesInclude;
                dataRow[XPlicaList.IndexColumnName] = sourceIndex;
                dataRow[XPlicaList.DestinationPathColumnName] = destinationPath;
                dataRow[XPlicaList.VersionColumnName] = version;
                dataRow[XPlicaList.MigrationResultColumnName] = actionResult;
                dataRow[XPlicaList.ResultDetailsColumnName] = actionRemarks;
                dataRow[XPlicaList.MigrationStatusColumnName] = actionStatus;

                _itemsToReimportTable.Rows.Add(dataRow);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Sets the include flag on the first row whose source path, destination path and
        /// destination index all equal the arguments, ignoring case; if no row matches, nothing
        /// changes. The default source "" matches rows whose source path is empty or DBNull,
        /// because DBNull.ToString() gives "". Any exception is logged against sourceIndex and
        /// swallowed, so the caller gets no signal of failure.
        /// </summary>
        public void Update(bool doesInclude, string sourceIndex, string destination, string source = "")
        {
            DataRow row = null;
            try
            {
                if (_itemsToReimportTable != null)
                {
                    var rows = from row1 in _itemsToReimportTable.Rows.Cast<DataRow>()
                               where (String.Equals(row1[XPlicaList.SourcePathColumnName].ToString(), source, StringComparison.InvariantCultureIgnoreCase)
                               && String.Equals(row1[XPlicaList.DestinationPathColumnName].ToString(), destination, StringComparison.InvariantCultureIgnoreCase))
                               && String.Equals(row1[XPlicaList.DestinationIndexColumnName].ToString(), sourceIndex, StringComparison.InvariantCultureIgnoreCase)
                               select row1;

                    // The query is lazy, so Count() and First() each run it over the whole table.
                    if (rows.Count() > 0)
                    {
                        row = rows.First();
                        if (row != null)
                        {
                            row[XPlicaList.IncludeColumnName] = doesInclude;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaList.TaskLog, XPlicaList.MigrationPlanErrorMessage, sourceIndex, ex.Message);
            }
        }

        /// <summary>
        /// Delete followed by AcceptChanges takes the row out of Rows at once, so later Find calls,
        /// row counts and Save no longer see it. If no row has the key, the call does nothing.
        /// </summary>
        public void Remove(string sourcePath, string destinationPath, string version)
        {
            DataRow dataRow = _itemsToReimportTable.Rows.Find(new object[] { sourcePath, destinationPath });
            if (dataRow != null)
            {
                dataRow.Delete();
                _itemsToReimportTable.AcceptChanges();
            }
        }

        /// <summary>
        /// Same removal, keyed on destinationPath alone.
        /// </summary>
        public void Remove(string destinationPath, string version)
        {
            DataRow dataRow = _itemsToReimportTable.Rows.Find(new object[] {  destinationPath });
            if (dataRow != null)
            {
                dataRow.Delete();
                _itemsToReimportTable.AcceptChanges();
            }
        }

        /// <summary>
        /// Returns true on both paths; any failure in DataFileReader.Fill reaches the caller as an
        /// exception, not as false.
        /// </summary>
        public bool Read()
        {
            if( _isDataRead)
            {
                return true;
            }

            DataFileReader.Fill(this);

            return true;
        }

        /// <summary>
        /// Passes the start index and row count straight to DataFileReader; the one-argument
        /// overload below passes only the start index.
        /// </summary>
        public void ReadPage(int startIndex, int count)
        {
            DataFileReader.FillPage(this, startIndex, count);
        }

        public void ReadPage(int startIndex)
        {
            DataFileReader.FillPage(this, startIndex);
        }

        /// <summary>
        /// Each resource is set to null after it is disposed, so a second call does nothing and the
        /// Connection and Adapter properties return null afterwards.
        /// </summary>
        public void CloseConnection()
        {
            if (_connection != null)
            {
                _connection.Close();
                _connection.Dispose();
                _connection = null;
            }
            if (_adapter != null)
            {
                _adapter.Dispose();
                _adapter = null;
            }
        }

        /// <summary>
        /// Rewrites the file at FileName with a header line followed by one line for each row whose
        /// include flag is true. Any exception is logged and not rethrown.
        /// </summary>
        public void Save()
        {
            try
            {
                if (string.IsNullOrEmpty(_itemPath))
                {
                    return;
                }

                // The field quote character comes from product settings; an empty setting falls
                // back to a double quote.
                string delimiter = new ProductSettings().JetTextDelimiter;
                if (delimiter == string.Empty)
                {
                    delimiter = "\"";
                }
                // FileMode.Create truncates an existing file. Encoding.Unicode writes UTF-16
                // little-endian with a byte order mark.
                using (FileStream fs = new FileStream(_itemPath, FileMode.Create))
                {
                    using (StreamWriter sw = new StreamWriter(fs, Encoding.Unicode))
                    {
                        // Header of 18 captions, each wrapped in the delimiter and joined by
                        // commas. Their order must match the row line below field for field:
                        // include, destination index, source path, destination path, then the size
                        // and compliance fields, versions, pending and failed.
                        sw.WriteLine(string.Format("{0}{1}{0},{0}{2}{0},{0}{3}{0},{0}{4}{0},{0}{5}{0},{0}{6}{0},{0}{7}{0},{0}{8}{0},{0}{9}{0},{0}{10}{0},{0}{11}{0},{0}{12}{0},{0}{13}{0},{0}{14}{0},{0}{15}{0},{0}{16}{0},{0}{17}{0},{0}{18}{0}", delimiter, XPlicaList.IncludeColumnName, XPlicaList.DestinationIndexColumnName, XPlicaList.SourcePathColumnName, XPlicaList.DestinationPathColumnName, XPlicaList.SourceSizeCaption, XPlicaList.SourceSizeInBytesCaption, XPlicaList.SourceReviewStatusCaption, XPlicaList.SourceCompliancePolicyCaption, XPlicaList.SourceCompliancePolicyHoldCaption, XPlicaList.SourceRetentionLabelCaption, XPlicaList.SourcePreservationCaption, XPlicaList.SourceRetentionLabelStringCaption, XPlicaList.SourceVersionColumnName, XPlicaList.PendingFilesColumnName, XPlicaList.SourceNumberOfVersions, XPlicaList.SourceRetentionPolicyString, XPlicaList.DestinationVersionColumnName, XPlicaList.FailedFilesColumnName));
                        foreach (DataRow row in _itemsToReimportTable.Rows)
                        {
                            // Only rows whose include value, read as text, parses as true are
                            // written: "True" is written and "False" is skipped. An empty or
                            // DBNull value throws FormatException, which ends in the catch and
                            // leaves the header and the lines already written in the file.
                            if (Convert.ToBoolean(row[XPlicaList.IncludeColumnName].ToString()))
                            {
                                // Same 18 fields in the header's order. With a double-quote
                                // delimiter, a line starts like "True","3","<source
                                // path>","<destination path>",...
                                sw.WriteLine(string.Format("{0}{1}{0},{0}{2}{0},{0}{3}{0},{0}{4}{0},{0}{5}{0},{0}{6}{0},{0}{7}{0},{0}{8}{0},{0}{9}{0},{0}{10}{0},{0}{11}{0},{0}{12}{0},{0}{13}{0},{0}{14}{0},{0}{15}{0},{0}{16}{0},{0}{17}{0},{0}{18}{0}", delimiter, row[XPlicaList.IncludeColumnName].ToString(), row[XPlicaList.DestinationIndexColumnName].ToString(), row[XPlicaList.SourcePathColumnName].ToString(), row[XPlicaList.DestinationPathColumnName].ToString(), row[XPlicaList.SourceSize].ToString(), row[XPlicaList.SourceSizeInBytes].ToString(), row[XPlicaList.SourceReviewStatus].ToString(), row[XPlicaList.SourceCompliancePolicy].ToString(), row[XPlicaList.SourceCompliancePolicyHold].ToString(), row[XPlicaList.SourceRetentionLabel].ToString(), row[XPlicaList.SourcePreservation].ToString(), row[XPlicaList.SourceRetentionLabelString].ToString(), row[XPlicaList.SourceVersionColumnName].ToString(), row[XPlicaList.PendingFilesColumnName].ToString(), row[XPlicaList.SourceNumberOfVersions].ToString(), row[XPlicaList.SourceRetentionPolicyString].ToString(), row[XPlicaList.DestinationVersionColumnName].ToString(), row[XPlicaList.FailedFilesColumnName].ToString()));
                            }
                        }
                        sw.Flush();
                        sw.Close();
                    }
                    fs.Close();
                }
            }
            catch (Exception ex)
            {
                // Failures while opening the file, converting a flag or writing all end here and
                // are only logged.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaList.TaskLog, "Failed to save Items in document library to migrate. Error: {0}", ex.Message);
            }
        }

        /// <summary>
        /// Removes every row but keeps the columns and the same table object.
        /// </summary>
        public void Clear()
        {
            _itemsToReimportTable.Clear();
        }

        /// <summary>
        /// Delegates to DataFileReader, which is handed this object.
        /// </summary>
        public long GetTotalRowCount()
        {
            return DataFileReader.GetRowCount(this);
        }

        /// <summary>
        /// Streams the XML with XmlReader and builds one row from each matching element's
        /// attributes. It returns false when the path is empty or when any exception is thrown, and
        /// rows added before the exception stay in the table. It returns true otherwise, even if no
        /// rows were added.
        /// </summary>
        internal bool ReadProcessedItemsDetails()
        {
            try
            {
                if (string.IsNullOrEmpty(_filePath))
                {
                    return false;
                }

                XmlReaderSettings xrs = new XmlReaderSettings();
                xrs.IgnoreWhitespace = true;
                // IgnoreWhitespace drops whitespace nodes, so the loop sees only significant
                // nodes.
                using (XmlReader reader = XmlReader.Create(_filePath, xrs))
                {
                    while (reader.Read())
                    {
                        // Element names are compared ignoring case, and a matching element with no
                        // attributes is skipped.
                        if (reader.NodeType == XmlNodeType.Element && string.Equals(reader.Name, XPlicaList.DistributionRowElementName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (reader.HasAttributes)
                            {
                                int totalTrailingFiles = 0;
                                int totalUpToVersion10Files = 0;

                                int seqFilesInCM = 0;
                                int seqFilesInPum = 0;
                                int seqFilesInDMM = 0;

                                int trailingFilesInCM = 0;
                                int trailingFilesInPum = 0;
                                int trailingFilesInDMM = 0;

                                int upToVersion10FilesInCM = 0;
                                int upToVersion10FilesInPum = 0;
                                int upToVersion10FilesInDMM = 0;

                                int totalNoOfFiles = 0;
                                int totalNoOfFilesInPum = 0;
                                int totalNoOfFilesInDMM = 0;

                                int totalProcessedFiles = 0;
                                int remainingFiles = 0;
                                int differenceOfFilesInCM = 0;
                                int differenceOfFilesInPum = 0;
                                int differenceOfFilesInDMM = 0;

                                string preservation = string.Empty;
                                string sourceSize = string.Empty;
                                string sourceSizeInBytes = string.Empty;
                                string reviewStatus = string.Empty;
                                string compliancePolicy = string.Empty;
                                string compliancePolicyHold = string.Empty;
                                string retentionLabel = string.Empty;
                                string retentionLabelString = string.Empty;
                                string retentionPolicyString = string.Empty;

                                // Assignment of Counts
                                seqFilesInCM = Int32.Parse(string.IsNullOrEmpty(reader.GetAttribute(XPlicaList.SequencialCountOfFilesWithUniqueNames_CM).ToString()) ? XPlicaList.ZeroValue : reader.GetAttribute(XPlicaList.SequencialCountOfFilesWithUniqueNames_CM).ToString());
                                // Each count attribute falls back to XPlicaList.ZeroValue when it
                                // is empty. A missing attribute makes GetAttribute return null, so
                                // ToString throws and the read stops in the catch. Non-numeric
                                // text makes Int32.Parse throw in the same way.
                                seqFilesInPum = Int32.Parse(string.IsNullOrEmpty(reader.GetAttribute(XPlicaList.SequencialCountOfFilesWithUniqueNames_Pum).ToString()) ? XPlicaList.ZeroValue : reader.GetAttribute(XPlicaList.SequencialCountOfFilesWithUniqueNames_Pum).ToString());
                                seqFilesInDMM = Int32.Parse(string.IsNullOrEmpty(reader.GetAttribute(XPlicaList.SequencialCountOfFilesWithUniqueNames_DMM).ToString()) ? XPlicaList.ZeroValue : reader.GetAttribute(XPlicaList.SequencialCountOfFilesWithUniqueNames_DMM).ToString());

                                trailingFilesInCM = Int32.Parse(string.IsNullOrEmpty(reader.GetAttribute(XPlicaList.TrailingCountOfFilesWithUniqueNames_CM).ToString()) ? XPlicaList.ZeroValue : reader.GetAttribute(XPlicaList.TrailingCountOfFilesWithUniqueNames_CM).ToString());
                                trailingFilesInPum = Int32.Parse(string.IsNullOrEmpty(reader.GetAttribute(XPlicaList.TrailingCountOfFilesWithUniqueNames_Pum).ToString()) ? XPlicaList.ZeroValue : reader.GetAttribute(XPlicaList.TrailingCountOfFilesWithUniqueNames_Pum).ToString());
                                trailingFilesInDMM = Int32.Parse(string.IsNullOrEmpty(reader.GetAttribute(XPlicaList.TrailingCountOfFilesWithUniqueNames_DMM).ToString()) ? XPlicaList.ZeroValue : reader.GetAttribute(XPlicaList.TrailingCountOfFilesWithUniqueNames_DMM).ToString());

                                upToVersion10FilesInCM = Int32.Parse(string.IsNullOrEmpty(reader.GetAttribute(XPlicaList.UpToVersion10Files_CM).ToString()) ? XPlicaList.ZeroValue : reader.GetAttribute(XPlicaList.UpToVersion10Files_CM).ToString());
                                upToVersion10FilesInPum = Int32.Parse(string.IsNullOrEmpty(reader.GetAttribute(XPlicaList.UpToVersion10Files_Pum).ToString()) ? XPlicaList.ZeroValue : reader.GetAttribute(XPlicaList.UpToVersion10Files_Pum).ToString());
                                upToVersion10FilesInDMM = Int32.Parse(string.IsNullOrEmpty(reader.GetAttribute(XPlicaList.UpToVersion10Files_DMM).ToString()) ? XPlicaList.ZeroValue : reader.GetAttribute(XPlicaList.UpToVersion10Files_DMM).ToString());

                                // No of Files
                                int totalNoOfTransferLimitFiles = seqFilesInCM + seqFilesInPum + seqFilesInDMM;
                                // Each total adds the CM, Pum and DMM counts. For example,
                                // trailing counts 1/0/0 give 1, and up-to-version-10 counts 4/2/1
                                // give 7.
                                totalTrailingFiles = trailingFilesInCM + trailingFilesInPum + trailingFilesInDMM;
                                totalUpToVersion10Files = upToVersion10FilesInCM + upToVersion10FilesInPum + upToVersion10FilesInDMM;
                                // Unlike the counts above, these three have no fallback, so an
                                // empty or missing attribute throws and stops the read.
                                totalNoOfFiles = int.Parse(reader.GetAttribute(XPlicaList.SourceFilesCount));
                                totalNoOfFilesInPum = int.Parse(reader.GetAttribute(XPlicaList.SourcePumFilesCount));
                                totalNoOfFilesInDMM = int.Parse(reader.GetAttribute(XPlicaList.SourceDmmFilesCount));

                                // Example: seq counts 2/1/0 (3), trailing 1/0/0 (1) and
                                // up-to-version-10 4/2/1 (7) make 11 processed files. Source
                                // counts 10/5/2 make 17 files, which leaves 6 remaining.
                                totalProcessedFiles = totalNoOfTransferLimitFiles + totalTrailingFiles + totalUpToVersion10Files;
                                remainingFiles = totalNoOfFiles + totalNoOfFilesInPum + totalNoOfFilesInDMM - totalProcessedFiles;
                                // Per-store leftover counts, using the same example: CM
                                // 10-(1+4+2)=3, Pum 5-(0+2+1)=2, DMM 2-(0+1+0)=1. These add up to
                                // the 6 remaining files.
                                differenceOfFilesInCM = totalNoOfFiles - (trailingFilesInCM + upToVersion10FilesInCM + seqFilesInCM);
                                differenceOfFilesInPum = totalNoOfFilesInPum - (trailingFilesInPum + upToVersion10FilesInPum + seqFilesInPum);
                                differenceOfFilesInDMM = totalNoOfFilesInDMM - (trailingFilesInDMM + upToVersion10FilesInDMM + seqFilesInDMM);

                                // A row is built only when there are transfer-limit files or the
                                // remaining count is nonzero. A negative remaining count also
                                // qualifies.
                                if (totalNoOfTransferLimitFiles != 0 || remainingFiles != 0)
                                {
                                    string sourcePath = string.Empty;
                                    string destinationPath = string.Empty;
                                    string numberOfVersions = string.Empty;
                                    int itemIndex = 0;
                                    DataRow dataRow = null;

                                    // The destination index must be present and an integer;
                                    // otherwise parsing throws and the read stops.
                                    itemIndex = int.Parse(reader.GetAttribute(XPlicaList.DestinationIndexColumnName));
                                    sourcePath = reader.GetAttribute(XPlicaList.SourceURLBeforeDMM);
                                    destinationPath = reader.GetAttribute(XPlicaList.TargetURLAfterDMM);
                                    // Parsing as double and back normalizes the text under the
                                    // current culture, for example "3.50" becomes "3.5". An empty
                                    // value becomes the parsed ZeroValue.
                                    numberOfVersions = double.Parse(string.IsNullOrEmpty(reader.GetAttribute(XPlicaList.SourceNumberOfVersions).ToString()) ? XPlicaList.ZeroValue : reader.GetAttribute(XPlicaList.SourceNumberOfVersions).ToString()).ToString();
                                    // The size, review, compliance, retention and preservation
                                    // attributes are copied as raw text with no parsing.
                                    sourceSize = reader.GetAttribute(XPlicaList.SourceSize);
                                    sourceSizeInBytes = reader.GetAttribute(XPlicaList.SourceSizeInBytes);
                                    reviewStatus = reader.GetAttribute(XPlicaList.SourceReviewStatus);
                                    compliancePolicy = reader.GetAttribute(XPlicaList.SourceCompliancePolicy);
                                    compliancePolicyHold = reader.GetAttribute(XPlicaList.SourceCompliancePolicyHold);
                                    retentionLabel = reader.GetAttribute(XPlicaList.SourceRetentionLabel);
                                    preservation = reader.GetAttribute(XPlicaList.SourcePreservation);
                                    retentionLabelString = reader.GetAttribute(XPlicaList.SourceRetentionLabelString);
                                    retentionPolicyString = reader.GetAttribute(XPlicaList.SourceRetentionPolicy);

                                    // Rows are added only when _taskType differs from
                                    // XPlicaList.TaskInventory; otherwise the element is read and
                                    // then dropped.
                                    if (_taskType != XPlicaList.TaskInventory && _taskType != XPlicaList.TaskInventory)
                                    {
                                        // Add to datatable
                                        dataRow = _itemsToReimportTable.NewRow();
                                        // The hidden-row column is not set here, so its
                                        // auto-increment gives the row the next number.
                                        dataRow[XPlicaList.DestinationIndexColumnName] = itemIndex;
                                        dataRow[XPlicaList.IncludeColumnName] = true;
                                        dataRow[XPlicaList.SourcePathColumnName] = sourcePath;
                                        dataRow[XPlicaList.DestinationPathColumnName] = destinationPath;
                                        dataRow[XPlicaList.SourceFilesCount] = totalNoOfFiles;
                                        dataRow[XPlicaList.SourcePumFilesCount] = totalNoOfFilesInPum;
                                        dataRow[XPlicaList.SourceDmmFilesCount] = totalNoOfFilesInDMM;
                                        // Trailing plus up-to-version-10 counts in DMM/Pum/CM
                                        // order; the example gives "1/2/5".
                                        dataRow[XPlicaList.DestinationVersionColumnName] = string.Format("{0}/{1}/{2}", (trailingFilesInDMM + upToVersion10FilesInDMM), (trailingFilesInPum + upToVersion10FilesInPum), (trailingFilesInCM + upToVersion10FilesInCM));
                                        // Total processed files, 11 in the example.
                                        dataRow[XPlicaList.SourceVersionColumnName] = totalProcessedFiles;
                                        // Seq counts in DMM/Pum/CM order; the example gives
                                        // "0/1/2".
                                        dataRow[XPlicaList.FailedFilesColumnName] = string.Format("{0}/{1}/{2}", seqFilesInDMM, seqFilesInPum, seqFilesInCM);
                                        // Leftover counts in CM/Pum/DMM order, the reverse of the
                                        // two columns above; the example gives "3/2/1".
                                        dataRow[XPlicaList.PendingFilesColumnName] = string.Format("{0}/{1}/{2}", differenceOfFilesInCM, differenceOfFilesInPum, differenceOfFilesInDMM);
                                        dataRow[XPlicaList.SourceNumberOfVersions] = numberOfVersions;
                                        dataRow[XPlicaList.SourceSize] = sourceSize;
                                        dataRow[XPlicaList.SourceSizeInBytes] = sourceSizeInBytes;
                                        dataRow[XPlicaList.SourceReviewStatus] = reviewStatus;
                                        dataRow[XPlicaList.SourceCompliancePolicy] = compliancePolicy;
                                        dataRow[XPlicaList.SourceCompliancePolicyHold] = compliancePolicyHold;
                                        dataRow[XPlicaList.SourceRetentionLabel] = retentionLabel;
                                        dataRow[XPlicaList.SourcePreservation] = preservation;
                                        dataRow[XPlicaList.SourceRetentionLabelString] = retentionLabelString;
                                        dataRow[XPlicaList.SourceRetentionPolicyString] = retentionPolicyString;

                                        _itemsToReimportTable.Rows.Add(dataRow);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaList.TaskLog, XPlicaList.FailedToReadProcessedItemFile, ex.Message);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Formats a byte count with binary thresholds (1024, 1024² and 1024³) and rounds it to one
        /// decimal place. Example: 1536 is 1.5 with the kilobyte suffix, and 5,000,000 gives
        /// 5,000,000/1,048,576 ≈ 4.77, which rounds to 4.8 with the megabyte suffix.
        /// </summary>
        private string ComputeSize(double ItemSize)
        {
            // The parameter is already a double, so this conversion returns the same value.
            double itemSize = Convert.ToDouble(ItemSize);

            string size = string.Empty;

            if (itemSize < 1024)
            {
                // Math.Round on a decimal uses midpoint-to-even rounding by default, so a value
                // exactly halfway rounds to the even digit.
                size = Convert.ToString(Math.Round(Convert.ToDecimal(itemSize), 1)) + XPlicaList.BytesPrefix;
            }

            else if (itemSize < 1048576)
            {
                size = Convert.ToString(Math.Round(Convert.ToDecimal((itemSize / 1024)), 1)) + XPlicaList.KiloBytesPrefix;
            }

            else if (itemSize < 1073741824)
            {
                size = Convert.ToString(Math.Round(Convert.ToDecimal((itemSize / 1048576)), 1)) + XPlicaList.MegaBytesPrefix;
            }

            else
            {
                size = Convert.ToString(Math.Round(Convert.ToDecimal((itemSize / 1073741824)), 1)) + XPlicaList.GigaBytesPrefix;
            }
            return size;
        }

        /// <summary>
        /// Assigned from outside; CloseConnection closes and disposes it and sets it to null.
        /// </summary>
        public OleDbConnection Connection
        {
            get
            {
                return _connection;
            }
            set
            {
                _connection = value;
            }
        }

        /// <summary>
        /// Assigned from outside; CloseConnection disposes it and sets it to null.
        /// </summary>
        public OleDbDataAdapter Adapter
        {
            get
            {
                return _adapter;
            }
            set
            {
                _adapter = value;
            }
        }

        /// <summary>
        /// This is the Pelvera TextReader named in the using alias, not System.IO.TextReader.
        /// </summary>
        public TextReader Reader
        {
            get
            {
                return _textReader;
            }
            set
            {
                _textReader = value;
            }
        }

        /// <summary>
        /// Only stored and returned here; none of this class's own methods read it.
        /// </summary>
        public OpenXmlManager OpenXMLReader
        {
            get
            {
                return _openXMLManager;
            }
            set
            {
                _openXMLManager = value;
            }
        }
    }
}
