/*
 * Holds the rows of an export task in an in-memory DataTable keyed by the pair (SourcePath,
 * DestinationPath), and for the CSV task type writes them to a delimited Unicode text file. Rows
 * are created with Add, changed through the Update overloads, marked deleted with Remove and
 * looked up with Find; Save then writes a header line and every current row in ItemID order to
 * FileName. Loading, paging and row counting are handed to DataFileReader, which receives this
 * object and is given the Connection, Adapter, Reader and OpenXMLReader properties along with
 * ContentTable. The IsValidMetadataTable overloads point FileName and SheetName at a metadata
 * file, load it, check its required columns and throw on failure, so afterwards ContentTable holds
 * that file's data instead of the task rows. ContentTable is the state every member shares, and
 * for task types other than CSV it stays null until it is assigned.
 */
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Web;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Data;
using System.Text;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using System;
using Pelvera.Windows.Application.Usage;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using TextReader = Pelvera.Windows.Application.Data.TextReader;

namespace Pelvera.XPlica.Exporting.Model
{
    /// <summary>
    /// One instance backs one task; any member that replaces ContentTable changes what Add, Find,
    /// Update, Remove and Save work on.
    /// </summary>
    [Serializable]
    public class ExportItemsDataFile : IDataFilePageable, IDataFileReadable
    {
        /// <summary>
        /// Path read by DataFileReader and overwritten by Save; set through FileName or by either
        /// IsValidMetadataTable overload.
        /// </summary>
        private string _fileName;
        /// <summary>
        /// Sheet to read from the metadata file; set through SheetName or by IsValidMetadataTable.
        /// </summary>
        private string _sheetName;
        /// <summary>
        /// Decides whether the constructor builds the task schema and whether Save writes anything
        /// at all.
        /// </summary>
        private string _taskType;
        private DataTable _dataTable;
        /// <summary>
        /// Read returns at once while this is true; the constructor starts it as false.
        /// </summary>
        private bool _isDataRead;
        /// <summary>
        /// Set only for the CSV task type, otherwise it keeps its default of false; it picks which
        /// Fill overload Read calls.
        /// </summary>
        private bool _isOldTask;
        private TaskSettings _taskSettings;
        /// <summary>
        /// OLE DB objects kept here for DataFileReader; CloseConnection disposes both and sets them
        /// back to null.
        /// </summary>
        private OleDbConnection _connection;
        private OleDbDataAdapter _adapter;
        private OpenXmlManager _openXMLManager;
        private TextReader _textReader;

        public enum MoveItemOptions
        {
            MoveFirst,
            MovePrevious,
            MoveNext,
            MoveLast
        };

        /// <summary>
        /// The schema and primary key exist only for the CSV task type; for any other type
        /// _dataTable stays null and checkOldTask is ignored.
        /// </summary>
        internal ExportItemsDataFile(string taskType, TaskSettings taskSettings, bool checkOldTask)
        {
            _taskType = taskType;
            _isDataRead = false;
            _taskSettings = taskSettings;

            if (_taskType == XPlicaListManagement15.XPlicaTaskType.ExportOperationViaCSV)
            {
                _isOldTask = checkOldTask;
                _dataTable = new DataTable();
                // Columns created with MappingType.Hidden are left out when the table is written
                // as XML; ItemID, ItemType, SourceListUrl and BaseType are hidden this way.
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.ItemID, typeof(Double), string.Empty, MappingType.Hidden));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.SourcePath, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.SourceTitle, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.DestinationPath, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.TraversalOption, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.TraversalButton, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.ItemType, typeof(Int32), string.Empty, MappingType.Hidden));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.SourceListUrl, typeof(String), string.Empty, MappingType.Hidden));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.CreateRootFolder, typeof(Boolean)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.CreateUnAvailableFolder, typeof(Boolean)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.CreateSite, typeof(Boolean)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.SiteTemplate, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.BaseType, typeof(Int32), string.Empty, MappingType.Hidden));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.DestinationListTitle, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.DestinationListUrl, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.GroupID, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.ApplyAll, typeof(Boolean)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.ContentInfo, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.MetadataFile, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.SheetName, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.DateFormat, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.TimeFormat, typeof(String)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.Replace, typeof(Boolean)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.DoesContainsfilter, typeof(Boolean)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.IsVersionFetchDateNotUpdate, typeof(Boolean)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.ApplyAllFilters, typeof(Boolean)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.UpdateTemplate, typeof(bool)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.AdminCenterURL, typeof(string)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.SourceWebTemplate, typeof(string)));
                _dataTable.Columns.Add(new DataColumn(XPlicaListManagement15.ExportTable.TargetWebTemplate, typeof(string)));
               
                // AutoIncrement is turned on, but Add always writes ItemID itself, so the number
                // computed there is the one that is kept.
                _dataTable.Columns[XPlicaListManagement15.ExportTable.ItemID].AutoIncrement = true;
                // The composite key is what Rows.Find uses in Add, Find, Update and Remove;
                // because both columns are key columns they also reject null values.
                _dataTable.PrimaryKey = new DataColumn[] { _dataTable.Columns[XPlicaListManagement15.ExportTable.SourcePath], _dataTable.Columns[XPlicaListManagement15.ExportTable.DestinationPath] };
            }
        }

        public string SheetName
        {
            get { return _sheetName; }
            set { _sheetName = value; }
        }

        /// <summary>
        /// Returns true whether or not Fill succeeds, so a caller cannot learn from the result
        /// whether any rows were loaded.
        /// </summary>
        public bool Read()
        {
            if (_isDataRead)
            {
                return true;
            }

            if (_isOldTask)
            {
                // Old task then we handle Sharepoint old task field to new task field conversion
                DataFileReader.Fill(this, true, _taskSettings);
            }
            else
            {
                // The plain Fill is used for tasks that need no field conversion.
                DataFileReader.Fill(this);
            }

            return true;
        }

        /// <summary>
        /// Returns false and changes nothing when a row with the same source and destination pair
        /// already exists; otherwise it appends a new row and returns true.
        /// </summary>
        public bool Add(string SourcePath, string DestinationPath, string SourceTitle, string SourceListUrl, string traversalOption, string traversalButton, int itemType, bool createRootFolder, bool createUnavailableFolder, bool siteCreationOption, string siteTemplate, int baseType, string groupID, bool applyAll, string contentInfo, string metadataFile, string dateFormat, string timeFormat, bool replace, bool updateTemplate, string adminCenterURL , string sourceWebTemplate, string targetWebTemplate)
        {
            DataRow dataRow = _dataTable.Rows.Find(new object[] { SourcePath, DestinationPath });
            // The next ItemID is one more than the last row's ID, not the row count. For example,
            // three rows whose last ID is 7 give 8, which keeps IDs rising after removals.
            double itemID = _dataTable.Rows.Count;
            if (itemID == 0)
            {
                // An empty table starts numbering at 1.
                itemID = 1;
            }
            else
            {
                DataRow lastRecord = _dataTable.Rows[_dataTable.Rows.Count - 1];
                // Rows.Count still includes rows marked Deleted, and reading the current value of
                // a deleted row throws, so the value kept before deletion is read instead.
                if (lastRecord.RowState == DataRowState.Deleted)
                {
                    itemID = Convert.ToDouble(lastRecord[XPlicaListManagement15.ExportTable.ItemID, DataRowVersion.Original]) + 1;
                }
                else
                {
                    itemID = Convert.ToDouble(lastRecord[XPlicaListManagement15.ExportTable.ItemID]) + 1;
                }
            }

            if (dataRow == null)
            {
                dataRow = _dataTable.NewRow();

                dataRow[XPlicaListManagement15.ExportTable.ItemID] = itemID;
                dataRow[XPlicaListManagement15.ExportTable.SourcePath] = SourcePath;
                dataRow[XPlicaListManagement15.ExportTable.SourceTitle] = SourceTitle;
                dataRow[XPlicaListManagement15.ExportTable.DestinationPath] = DestinationPath;
                dataRow[XPlicaListManagement15.ExportTable.SourceListUrl] = SourceListUrl;
                dataRow[XPlicaListManagement15.ExportTable.TraversalOption] = traversalOption;
                dataRow[XPlicaListManagement15.ExportTable.TraversalButton] = traversalButton;
                dataRow[XPlicaListManagement15.ExportTable.ItemType] = itemType;
                dataRow[XPlicaListManagement15.ExportTable.BaseType] = baseType;
                dataRow[XPlicaListManagement15.ExportTable.CreateRootFolder] = createRootFolder;
                dataRow[XPlicaListManagement15.ExportTable.CreateUnAvailableFolder] = createUnavailableFolder;
                // A new row starts with no resolved destination list: the title gets the
                // NotAvailable constant and the URL is empty.
                dataRow[XPlicaListManagement15.ExportTable.DestinationListTitle] = XPlicaConstants.NotAvailable;
                dataRow[XPlicaListManagement15.ExportTable.DestinationListUrl] = string.Empty;
                dataRow[XPlicaListManagement15.ExportTable.CreateSite] = siteCreationOption;
                dataRow[XPlicaListManagement15.ExportTable.SiteTemplate] = siteTemplate;
                dataRow[XPlicaListManagement15.ExportTable.GroupID] = groupID;
                dataRow[XPlicaListManagement15.ExportTable.ApplyAll] = applyAll;
                dataRow[XPlicaListManagement15.ExportTable.ContentInfo] = contentInfo;
                dataRow[XPlicaListManagement15.ExportTable.MetadataFile] = metadataFile;
                dataRow[XPlicaListManagement15.ExportTable.DateFormat] = dateFormat;
                dataRow[XPlicaListManagement15.ExportTable.TimeFormat] = timeFormat;
                dataRow[XPlicaListManagement15.ExportTable.Replace] = replace;
                // The three filter and version flags always start false; the Update overloads are
                // the only members shown that change them later.
                dataRow[XPlicaListManagement15.ExportTable.DoesContainsfilter] = false;
                dataRow[XPlicaListManagement15.ExportTable.IsVersionFetchDateNotUpdate] = false;
                dataRow[XPlicaListManagement15.ExportTable.ApplyAllFilters ] = false;
                dataRow[XPlicaListManagement15.ExportTable.UpdateTemplate] = updateTemplate;
                dataRow[XPlicaListManagement15.ExportTable.AdminCenterURL ] = adminCenterURL ;
                dataRow[XPlicaListManagement15.ExportTable.SourceWebTemplate] = sourceWebTemplate;
                dataRow[XPlicaListManagement15.ExportTable.TargetWebTemplate] = targetWebTemplate;

                // Adding the row checks the primary key again, so a pair that Find missed but the
                // key rejects would throw here rather than return false.
                _dataTable.Rows.Add(dataRow);
                return true;
            }
            return false;
        }

        public void Clear()
        {
            // Removes every row outright while keeping columns and key, unlike Remove, which can
            // leave rows behind in the Deleted state.
            _dataTable.Clear();
        }

        /// <summary>
        /// Does nothing when no row matches the pair; the other two overloads behave the same way.
        /// </summary>
        public void Update(string sourcePath, string destinationPath, string contentInfo)
        {
            DataRow dataRow = _dataTable.Rows.Find(new object[] { sourcePath, destinationPath });

            if (dataRow != null)
            {
                dataRow[ExportTable.ContentInfo] = contentInfo;
            }
        }

        /// <summary>
        /// Stores per-row metadata settings, and the row's own SheetName column is written here
        /// rather than the object's SheetName property.
        /// </summary>
        public void Update(string sourcePath, string destinationPath, string metadataFile, string sheetName, string dateFormat, string timeFormat, bool applyAll)
        {
            DataRow dataRow = _dataTable.Rows.Find(new object[] { sourcePath, destinationPath });

            if (dataRow != null)
            {
                dataRow[ExportTable.MetadataFile] = metadataFile;
                dataRow[ExportTable.SheetName] = sheetName;
                dataRow[ExportTable.DateFormat] = dateFormat;
                dataRow[ExportTable.TimeFormat] = timeFormat;
                // The applyAll argument goes into the IsVersionFetchDateNotUpdate column; the
                // ApplyAll column is left unchanged.
                dataRow[ExportTable.IsVersionFetchDateNotUpdate] = applyAll;
            }
        }

        public void Update(string sourcePath, string destinationPath, bool doesContainsFilter, bool applyAll)
        {
            DataRow dataRow = _dataTable.Rows.Find(new object[] { sourcePath, destinationPath });

            if (dataRow != null)
            {
                dataRow[ExportTable.DoesContainsfilter] = doesContainsFilter;
                // Here applyAll goes into ApplyAllFilters.
                dataRow[ExportTable.ApplyAllFilters ] = applyAll;
            }
        }

        /// <summary>
        /// A row still in the Added state is dropped from the table at once; any other row stays
        /// with RowState Deleted, which Add's last-row check and Save's Select both allow for.
        /// </summary>
        public void Remove(string sourcePath, string destinationPath)
        {
            DataRow dataRow = _dataTable.Rows.Find(new object[] { sourcePath, destinationPath });

            if (dataRow != null)
            {
                dataRow.Delete();
            }
        }

        /// <summary>
        /// Returns null when the pair is not present; the row returned is live, so changes made to
        /// it go straight into the table.
        /// </summary>
        public DataRow Find(string sourcePath, string destinationPath)
        {
            return _dataTable.Rows.Find(new object[] { sourcePath, destinationPath });
        }

        /// <summary>
        /// Writes nothing for task types other than CSV; FileName must be set first, or opening the
        /// stream fails and the catch block logs the error and rethrows it.
        /// </summary>
        public void Save()
        {
            try
            {
                if (_taskType != XPlicaListManagement15.XPlicaTaskType.ExportOperationViaCSV)
                {
                    return;
                }

                // The configured Jet text delimiter is used, and when it is empty the constant CSV
                // delimiter is used instead.
                string delimiter = Product.JetTextDelimiter;
                if (delimiter == string.Empty)
                    delimiter = XPlicaListManagement15.XPlicaConstants.CSVFileDelimiter;   

                // FileMode.Create truncates an existing file, so the file always holds exactly the
                // rows written by this call.
                using (FileStream fileStream = new FileStream(_fileName, FileMode.Create))
                {
                    // Encoding.Unicode writes UTF-16 little-endian with a byte order mark, and any
                    // reader of this file must expect that.
                    using (StreamWriter streamWriter = new StreamWriter(fileStream, Encoding.Unicode))
                    {
                        // The header and every row go through the same ColumnHeaders format with
                        // 29 column values and 28 delimiters in the same order, so adding a column
                        // means changing the format, this call and the row call together; ItemID
                        // is never written.
                        streamWriter.WriteLine(string.Format(XPlicaListManagement15.ExportTaskSettings.ColumnHeaders,
                        XPlicaListManagement15.ExportTable.SourcePath, delimiter,
                        XPlicaListManagement15.ExportTable.SourceTitle, delimiter,
                        XPlicaListManagement15.ExportTable.DestinationPath, delimiter,
                        XPlicaListManagement15.ExportTable.TraversalOption, delimiter,
                        XPlicaListManagement15.ExportTable.TraversalButton, delimiter,
                        XPlicaListManagement15.ExportTable.ItemType, delimiter,
                        XPlicaListManagement15.ExportTable.SourceListUrl, delimiter,
                        XPlicaListManagement15.ExportTable.CreateRootFolder, delimiter,
                        XPlicaListManagement15.ExportTable.CreateUnAvailableFolder, delimiter,
                        XPlicaListManagement15.ExportTable.CreateSite, delimiter,
                        XPlicaListManagement15.ExportTable.SiteTemplate, delimiter,
                        XPlicaListManagement15.ExportTable.BaseType, delimiter,
                        XPlicaListManagement15.ExportTable.DestinationListTitle, delimiter,
                        XPlicaListManagement15.ExportTable.DestinationListUrl, delimiter,
                        XPlicaListManagement15.ExportTable.GroupID, delimiter,
                        XPlicaListManagement15.ExportTable.ApplyAll, delimiter,
                        XPlicaListManagement15.ExportTable.ContentInfo, delimiter,
                        XPlicaListManagement15.ExportTable.MetadataFile, delimiter,
                        XPlicaListManagement15.ExportTable.SheetName, delimiter,
                        XPlicaListManagement15.ExportTable.DateFormat, delimiter,
                        XPlicaListManagement15.ExportTable.TimeFormat, delimiter,
                        XPlicaListManagement15.ExportTable.Replace, delimiter,
                        XPlicaListManagement15.ExportTable.DoesContainsfilter, delimiter,
                        XPlicaListManagement15.ExportTable.IsVersionFetchDateNotUpdate, delimiter,
                        XPlicaListManagement15.ExportTable.ApplyAllFilters, delimiter,
                        XPlicaListManagement15.ExportTable.UpdateTemplate, delimiter,
                        XPlicaListManagement15.ExportTable.AdminCenterURL, delimiter,
                        XPlicaListManagement15.ExportTable.SourceWebTemplate, delimiter,
                        XPlicaListManagement15.ExportTable.TargetWebTemplate));

                        // Select with an empty filter returns only current rows, so rows marked
                        // Deleted are left out, sorted by ItemID. For example, rows with IDs 3, 1,
                        // 2 are written in the order 1, 2, 3.
                        foreach (DataRow dataRow in _dataTable.Select(string.Empty, XPlicaListManagement15.ExportTable.ItemID))
                        {
                            streamWriter.WriteLine(string.Format(XPlicaListManagement15.ExportTaskSettings.ColumnHeaders,
                            dataRow[XPlicaListManagement15.ExportTable.SourcePath].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.SourceTitle].ToString().Replace(XPlicaConstants.Quote, XPlicaConstants.DoubleQuotes), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.DestinationPath].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.TraversalOption].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.TraversalButton].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.ItemType].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.SourceListUrl].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.CreateRootFolder].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.CreateUnAvailableFolder].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.CreateSite].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.SiteTemplate].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.BaseType].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.DestinationListTitle].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.DestinationListUrl].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.GroupID].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.ApplyAll].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.ContentInfo].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.MetadataFile].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.SheetName].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.DateFormat].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.TimeFormat].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.Replace].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.DoesContainsfilter].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.IsVersionFetchDateNotUpdate].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.ApplyAllFilters ].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.UpdateTemplate].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.AdminCenterURL ].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.SourceWebTemplate].ToString(), delimiter,
                            dataRow[XPlicaListManagement15.ExportTable.TargetWebTemplate].ToString()));
                        }

                        streamWriter.Flush();
                        streamWriter.Close();
                    }

                    fileStream.Close();
                }
            }
            catch (Exception ex)
            {
                // Any failure, including a missing FileName, is written to the error log and then
                // passed on to the caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.ExportActivity.ModuleName, XPlicaListManagement15.ExportActivity.Save , ex.Message);
                // The bare throw keeps the original exception and stack trace for the caller.
                throw;
            }
        }

        /// <summary>
        /// DataFileReader fills ContentTable with count rows starting at startIndex, and its
        /// boolean result is discarded here.
        /// </summary>
        public void ReadPage(int startIndex, int count)
        {
            DataFileReader.FillPage(this, startIndex, count);
        }

        public void ReadPage(int startIndex)
        {
            // Reads exactly one row starting at startIndex.
            DataFileReader.FillPage(this, startIndex, 1);
        }
       
        /// <summary>
        /// Closes the OLE DB connection and disposes the adapter, then sets both to null so a
        /// second call does nothing; Reader and OpenXMLReader are not touched.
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
        /// Returns true or throws, never false. The existing table is disposed and replaced with an
        /// empty one, so task rows and their schema are lost, and on success ContentTable holds the
        /// file's first row while recordCount holds the total from GetRowCount.
        /// </summary>
        public bool IsValidMetadataTable(string metadataFile, string sheetName, out long recordCount)
        {
            bool isInvalidMetadataTable = false;
            string errorMessage = string.Empty;
            recordCount = 0;
            try
            {
                _fileName = metadataFile;
                _sheetName = sheetName;

                if (_dataTable != null)
                {
                    _dataTable.Dispose();
                    _dataTable = null;
                }

                _dataTable = new DataTable();
                // Only the first row is loaded, which is enough to get the column headers for the
                // checks below; when FillPage returns false no check runs and the method returns
                // true with recordCount 0.
                if (DataFileReader.FillPage(this, 0,1))
                {
                    // Only one of the two path errors is kept, and a missing SourcePath is
                    // reported ahead of a missing DestinationPath.
                    if (_dataTable.Columns.IndexOf(XPlicaListManagement15.ExportTable.SourcePath) == -1)
                    {
                        errorMessage = XPlicaListManagement15.TaskExceptions.ColumnSourcePathisNotReferred + StringFormat.Quotes(_fileName);
                        isInvalidMetadataTable = true;
                    }
                    else if (_dataTable.Columns.IndexOf(XPlicaListManagement15.ExportTable.DestinationPath) == -1)
                    {
                        errorMessage = XPlicaListManagement15.TaskExceptions.ColumnDestinationPathisn + StringFormat.Quotes(_fileName);
                        isInvalidMetadataTable = true;
                    }

                    // ChildNode is required only when the task type contains the
                    // indexed-folder-traversal marker and the file has the XML extension. Because
                    // this assignment runs last, its message replaces an earlier path error, so a
                    // file missing both SourcePath and ChildNode reports ChildNode.
                    if (_taskType.Contains(XPlicaListManagement15.ExportConstants.IndexedFolderTraversal) && metadataFile.EndsWith(XPlicaListManagement15.ExportConstants.XMLExtensionName) && _dataTable.Columns.IndexOf(XPlicaListManagement15.ExportConstants.ChildNode) == -1)
                    {
                        errorMessage = XPlicaListManagement15.TaskExceptions.ChildNodeColumnIsNecessaryInMetaFile + StringFormat.Quotes(_fileName);
                        isInvalidMetadataTable = true;
                    }

                    if (!isInvalidMetadataTable)
                    {
                        foreach (DataColumn currentColumn in _dataTable.Columns)
                        {
                            // Names are decoded only after validation, so they are compared in
                            // their encoded form. Example: a header read as "Title &amp; Notes"
                            // becomes "Title & Notes".
                            currentColumn.ColumnName = HttpUtility.HtmlDecode(currentColumn.ColumnName);
                        }
                    }
                    // The count is still taken when a check has failed, but the throw below
                    // discards it.
                    recordCount = DataFileReader.GetRowCount(this);
                }
            }
            catch (Exception ex)
            {
                // Any exception from reading becomes a validation failure: it is logged and its
                // message is thrown again below as a plain Exception, so the original type and
                // stack trace are lost.
                isInvalidMetadataTable = true;
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.TaskManagerActivity.ModuleName, XPlicaListManagement15.TaskManagerActivity.IsValidMetadataTable , ex.Message);
            }
            finally
            {
                // Runs on success and failure alike, after the row count, so the connection and
                // adapter are always released before this method returns.
                CloseConnection();
            }

            if (isInvalidMetadataTable)
            {
                // A failed check leaves ContentTable null, so later calls that touch the table
                // need a fresh load or assignment first.
                _dataTable = null;
                throw new Exception(errorMessage);
            }
            return true;
        }

        /// <summary>
        /// Runs the same checks as the overload above, but it loads the whole file with Fill into
        /// the current table without replacing it first, returns no count and leaves the connection
        /// and adapter for CloseConnection to release.
        /// </summary>
        public bool IsValidMetadataTable(string metadataFile, string sheetName)
        {
            bool isInvalidMetadataTable = false;
            string errorMessage = string.Empty;

            try
            {
                _fileName = metadataFile;
                _sheetName = sheetName;

                // When Fill returns false nothing is checked and the method returns true.
                if (DataFileReader.Fill(this))
                {
                    if (_dataTable.Columns.IndexOf(XPlicaListManagement15.ExportTable.SourcePath) == -1)
                    {
                        errorMessage = XPlicaListManagement15.TaskExceptions.ColumnSourcePathisNotReferred + StringFormat.Quotes(_fileName);
                        isInvalidMetadataTable = true;
                    }
                    else if (_dataTable.Columns.IndexOf(XPlicaListManagement15.ExportTable.DestinationPath) == -1)
                    {
                        errorMessage = XPlicaListManagement15.TaskExceptions.ColumnDestinationPathisNotReferred + StringFormat.Quotes(_fileName);
                        isInvalidMetadataTable = true;
                    }

                    if (_taskType.Contains(XPlicaListManagement15.ExportConstants.IndexedFolderTraversal) && metadataFile.EndsWith(XPlicaListManagement15.ExportConstants.XMLExtensionName) && _dataTable.Columns.IndexOf(XPlicaListManagement15.ExportConstants.ChildNode) == -1)
                    {
                        errorMessage = XPlicaListManagement15.TaskExceptions.ChildNodeColumnIsNecessaryInMetaFile + StringFormat.Quotes(_fileName);
                        isInvalidMetadataTable = true;
                    }

                    if (!isInvalidMetadataTable)
                    {
                        foreach (DataColumn currentColumn in _dataTable.Columns)
                        {
                            currentColumn.ColumnName = HttpUtility.HtmlDecode(currentColumn.ColumnName);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are logged and rethrown as a plain Exception carrying only the message,
                // just as in the other overload.
                isInvalidMetadataTable = true;
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.TaskManagerActivity.ModuleName, XPlicaListManagement15.TaskManagerActivity.IsValidMetadataTable  , ex.Message);
            }

            if (isInvalidMetadataTable)
            {
                _dataTable = null;
                throw new Exception(errorMessage);
            }
            return true;
        }

        /// <summary>
        /// Both the file Save writes to and the file DataFileReader reads from.
        /// </summary>
        public string FileName
        {
            get { return _fileName; }
            set { _fileName = value; }
        }

        /// <summary>
        /// Assigning a table here skips the constructor's schema; Add, Find, Update and Remove use
        /// Rows.Find, which throws when the table has no primary key on (SourcePath,
        /// DestinationPath).
        /// </summary>
        public DataTable ContentTable
        {
            get { return _dataTable; }
            set { _dataTable = value; }
        }

        /// <summary>
        /// Asks DataFileReader for the row count of the file at FileName, which can differ from the
        /// number of rows loaded into ContentTable.
        /// </summary>
        public long GetTotalRowCount()
        {
            return DataFileReader.GetRowCount(this);
        }
        /// <summary>
        /// Metadata File Database Connection
        /// </summary>
        public OleDbConnection Connection
        {
            // Held here so that CloseConnection can close and dispose it.
            get { return _connection; }
            set { _connection = value; }
        }

        /// <summary>
        /// Metadata File Database Adapter
        /// </summary>
        public OleDbDataAdapter Adapter
        {
            // CloseConnection disposes it along with the connection.
            get { return _adapter; }
            set { _adapter = value; }
        }


        /// <summary>
        /// Metadata File Text Data Reader
        /// </summary>
        public TextReader Reader
        {
            // CloseConnection does not release this reader.
            get { return _textReader; }
            set { _textReader = value; }
        }

        /// <summary>
        /// Metadata File OpenXml Docuemnt Data Reader
        /// </summary>
        public OpenXmlManager OpenXMLReader
        {
            // Like Reader, this is kept for DataFileReader, and CloseConnection leaves it as it
            // is.
            get { return _openXMLManager; }
            set { _openXMLManager = value; }
        }

    }
}
