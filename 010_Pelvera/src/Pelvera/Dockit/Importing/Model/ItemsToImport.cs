using System;
using System.Data;
using System.IO;
using System.Collections.Generic;
using Pelvera.DMS;
using Pelvera.Windows.Application.UI;
using Pelvera.Windows.FileSystem;
using Pelvera.Windows.Application.Data;
using System.Drawing;
using Pelvera.Windows.Application.Logging;
using Pelvera.Dockit.Importing.Model;
using System.Linq;
using Pelvera.Dockit.Importing.Controller;
using static Pelvera.Dockit.Importing.ProcessManagement.TaskValidator;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>Represents the details of the items to be imported.
    /// </summary>
    public class ItemsToImport
    {
        private IReadPage _reader;
        /// <summary>Specifies the direction in which the items have to be moved, using the 'Move' method.
        /// </summary>
        public enum MoveItemOptions
        {
            /// <summary>Moves the items to first position.
            /// </summary>
            MoveFirst,
            /// <summary>Moves the items to the position that is before the existing position.
            /// </summary>
            MovePrevious,
            /// <summary>Moves the items to the position that is after the existing position.
            /// </summary>
            MoveNext,
            /// <summary>Moves the item to the last position.
            /// </summary>
            MoveLast
        }
        /// <summary>Gets or sets the interface for data reading page by page. setting up this interface provides the reader to read the data by row by row from text file.
        /// </summary>
        /// <value><see cref="IReadPage" /></value>
        /// <returns>The interface of data reader object.</returns>
        public IReadPage PagewiseReader
        {
            get { return _reader; }
            set { _reader = value; }
        }
        private string m_FilePath;
        private string m_SheetName;
        private string m_TaskType;
        private DataTable m_DataTable;
        private bool m_IsDataRead;

        internal ItemsToImport(String taskType)
        {
            m_TaskType = taskType;
            m_IsDataRead = false;
            m_DataTable = new DataTable();
            // The order index is a double so new rows can be numbered after the last one; it
            // drives the sort order on Save.
            m_DataTable.Columns.Add(new DataColumn(Res.COL_ORDER_INDEX, typeof(double), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_CHECK, typeof(bool)));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_ITEM_IMAGE, typeof(Bitmap), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_SOURCE_PATH, typeof(string))); //Source
            m_DataTable.Columns.Add(new DataColumn(Res.COL_DESTINATION_PATH, typeof(string))); //TargetFolder
            m_DataTable.Columns.Add(new DataColumn(Res.COL_CREATE_TOP_LEVEL_FOLDER, typeof(string)));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_FOLDER_OPTION, typeof(string)));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_TYPE, typeof(String), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_CONTENT_SIZE, typeof(string), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_FILES_INFO, typeof(string), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_FOLDERS_INFO, typeof(string), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_LIST_ID, typeof(string), "", MappingType.Hidden));
            m_DataTable.Columns.Add(new DataColumn(Res.COL_LIST_TITLE, typeof(string), "", MappingType.Hidden));
            // The personal site column exists only for this task type; writing it for other types
            // would fail because the column is absent.
            if (m_TaskType == Res.TASK_SHAREPOINT1013)
            {
                m_DataTable.Columns.Add(new DataColumn(Res.COL_PERSONAL_SITE, typeof(string)));
            }
            m_DataTable.Columns.Add(new DataColumn(Res.COL_USER_DISPLAY, typeof(string)));

            // Only these task types get the source and destination key that Add, ModifyOptions and
            // Remove look rows up by; for other types Rows.Find throws because there is no primary
            // key.
            if (m_TaskType == Res.TASK_COMMAND_LINE || m_TaskType == Res.TASK_SHAREPOINT1013)
            {
                m_DataTable.Columns[Res.COL_ORDER_INDEX].AutoIncrement = true;
                m_DataTable.PrimaryKey = new DataColumn[] { m_DataTable.Columns[Res.COL_SOURCE_PATH], m_DataTable.Columns[Res.COL_DESTINATION_PATH] };
            }
        }

        /// <summary>Gets or sets the path of the data source containing the item details. Based on the path provided, the data will be read from accompanying XML file or text file.
        /// </summary>
        /// <returns>Path specified for the data source.</returns>
        public String ContentFileName { get { return m_FilePath; } set { m_FilePath = value; } }
        /// <summary>Gets or sets the sheet name of the excel file.
        /// </summary>
        /// <returns>The sheet name of the excel file or empty value.</returns>
        public String ContentSheetName { get { return m_SheetName; } set { m_SheetName = value; } }
        /// <summary>Gets the <see cref="System.Data.DataTable" /> object containing all the items to be imported as specified by users via GUI.
        /// </summary>
        /// <value>Items to be imported.</value>
        public DataTable ContentTable { get { return m_DataTable; } }

        /// <summary>Reads from the data source specified.
        /// </summary>
        /// <returns>True, if successfully read from the data source; false, otherwise.</returns>
        public Boolean Read()
        {
            // Reading happens once per instance; later calls return true without touching the file
            // again.
            if (m_IsDataRead) return true;
            // Auto increment is switched on only while rows are loaded, so each read row gets an
            // order index, and is switched off again afterwards.
            m_DataTable.Columns[Res.COL_ORDER_INDEX].AutoIncrement = true;
            String error = "";
            // A missing file is reported to the task activity checksum and gives false; other
            // failures below are only logged and still return true.
            if (!System.IO.File.Exists(ContentFileName))
            {
                error = String.Format(Res.MSG_METADATA_NOTFOUND, ContentFileName);
                ProcessManagement.TaskValidator.CheckSumUpdater.UpdateTaskActivity(ProcessManagement.TaskActivityType.DoesMetadataFileExist, Res.STATUS_FAILURE);
                return false;
            }
            if (ContentFileName.EndsWith(Res.FILE_EXT_XML, StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // The XML path replaces the whole table with the one returned, so the columns
                    // set up in the constructor and the auto increment switch no longer apply to
                    // it.
                    this.m_DataTable = OpenXmlManager.GetExtractedMetadataTable(ContentFileName, ContentSheetName, ref error);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.FUNC_ERROR_TITLE, Res.SUBJCT_GENERAL_ERROR, ex.Message);
                }
            }
            else
            {
                // The tasks folder's own selected items file is skipped here, leaving the table
                // empty while Read still returns true.
                if (m_DataTable != null && Validate(ContentFileName) == true)
                {
                    // Lines are read by number starting at 1, so the header line that Save writes
                    // first is read as well; it usually fails the parse and is only logged.
                    IEnumerable<Int32> range = Enumerable.Range(1, PagewiseReader.GetFileLinesCount(ContentFileName));
                    foreach (String line in PagewiseReader.GetFileLines(ContentFileName, range))
                    {
                        try
                        {
                            String[] values = PagewiseReader.GetEntityValues(line);

                            if (values != null)
                            {
                                DataRow row = m_DataTable.NewRow();
                                row[Res.COL_SOURCE_PATH] = values[0].Trim();
                                row[Res.COL_DESTINATION_PATH] = values[1].Trim();
                                // The field count fixes the layout: 6 fields have no size, 7 add
                                // the size, and 9 to 12 also carry file and folder counts. Missing
                                // counts are filled with zero so the display can still be built.
                                if (values.Count() == 6)
                                {
                                    row[Res.COL_CHECK] = this.setBoolean(values[2]);
                                    row[Res.COL_CREATE_TOP_LEVEL_FOLDER] = values[3].Trim();
                                    row[Res.COL_FOLDER_OPTION] = values[4].Trim();
                                    row[Res.COL_TYPE] = values[5].Trim();


                                    row[Res.COL_CONTENT_SIZE] = Res.VALUE_ZERO;
                                    row[Res.COL_FOLDERS_INFO] = Res.VALUE_ZERO;
                                    row[Res.COL_FILES_INFO] = Res.VALUE_ZERO;
                                }
                                if (values.Count() == 7)
                                {
                                    row[Res.COL_CHECK] = this.setBoolean(values[2]);
                                    row[Res.COL_CREATE_TOP_LEVEL_FOLDER] = values[3].Trim();
                                    row[Res.COL_FOLDER_OPTION] = values[4].Trim();
                                    row[Res.COL_TYPE] = values[5].Trim();
                                    row[Res.COL_CONTENT_SIZE] = values[6].Trim();

                                    row[Res.COL_FOLDERS_INFO] = Res.VALUE_ZERO;
                                    row[Res.COL_FILES_INFO] = Res.VALUE_ZERO;
                                }
                                // With 11 fields, fields 9 and 10 are the list id and title, while
                                // a SharePoint task also takes field 10 as the personal site. With
                                // 12 fields (Save's SharePoint layout) fields 9 to 11 are the
                                // personal site, list id and title, and with 9 or 10 no list fields
                                // are read.
                                if (values.Count() == 9 || values.Count() == 10 || values.Count() == 11 || values.Count() == 12)
                                {
                                    row[Res.COL_CHECK] = this.setBoolean(values[2]);
                                    row[Res.COL_CREATE_TOP_LEVEL_FOLDER] = values[3].Trim();
                                    row[Res.COL_FOLDER_OPTION] = values[4].Trim();
                                    row[Res.COL_TYPE] = values[5].Trim();
                                    row[Res.COL_CONTENT_SIZE] = values[6].Trim();
                                    row[Res.COL_FILES_INFO] = values[7].Trim();
                                    row[Res.COL_FOLDERS_INFO] = values[8].Trim();
                                    if (m_TaskType == Res.TASK_SHAREPOINT1013 && values.Count() == 11)
                                    {
                                        row[Res.COL_PERSONAL_SITE] = values[10].Trim();
                                    }
                                    if (m_TaskType == Res.TASK_SHAREPOINT1013 && values.Count() == 12)
                                    {
                                        row[Res.COL_PERSONAL_SITE] = values[9].Trim();
                                        row[Res.COL_LIST_ID] = values[10].Trim();
                                        row[Res.COL_LIST_TITLE] = values[11].Trim();
                                    }

                                    if (values.Count() == 11)
                                    {
                                        row[Res.COL_LIST_ID] = values[9].Trim();
                                        row[Res.COL_LIST_TITLE] = values[10].Trim();
                                    }
                                }
                                // The display text is built from the size and count columns, so it
                                // must come after they are filled.
                                row[Res.COL_USER_DISPLAY] = GetDisplay(row);
                                m_DataTable.Rows.Add(row);
                            }
                        }
                        catch (Exception ex)
                        {
                            // A bad line is logged with its text and skipped; the remaining lines
                            // are still read.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.STATUS_ERROR_TITLE, Res.SUBJCT_READ_EXCEPTION, Res.MSG_ERRORED_ROW, line, ex.Message);
                        }
                    }
                }
                m_DataTable.Columns[Res.COL_ORDER_INDEX].AutoIncrement = false;


            }

            return true;

        }

        private string setBoolean(string value)
        {
            string result = Res.VALUE_FALSE;
            try
            {
                // Only the exact true or false text, after trimming and compared by case, is kept;
                // anything else, including empty, becomes false.
                if (value == null || String.IsNullOrEmpty(value) || String.IsNullOrWhiteSpace(value))
                {
                    result = Res.VALUE_FALSE;
                }
                else if (value.Trim().Equals(Res.VALUE_TRUE, StringComparison.InvariantCulture) || value.Trim().Equals(Res.VALUE_FALSE, StringComparison.InvariantCulture))
                {
                    result = value.Trim();

                }
            }
            catch (Exception)
            {
            }

            return result;
        }
        /// <summary>Gets information about an item from its first parameter, which can be a folder or a file.
        /// </summary>
        /// <param name="sourcePath">The full path of the item from which you want to get the information.</param>
        /// <param name="folderTraversal">Whether the folders alone or files alone, or both folders and files, or no folders nor files should be counted.
        /// </param>
        /// <param name="files">The number of files under the specified folder.
        /// </param>
        /// <param name="folders">The number of folders under the specified folder.
        /// </param>
        /// <param name="contentSize">The size of the files and folders within the specified folder.
        /// </param>
        /// <returns>A user display containing the number of files and folders, and the calculated size of files and folders.
        /// </returns>
        public string GetContentValues(String sourcePath, String folderTraversal, out int files, out int folders, out long contentSize)
        {
            string display = Res.DISPLAY_CONTENT;
            files = 0;
            folders = 0;
            contentSize = 0;
            try
            {
                switch (folderTraversal)
                {
                    case Res.TRAVERSAL_ALL: //Folders + files
                        // Both counts walk every subdirectory, and the size is the total returned
                        // with the file list.
                        files = IO.File.GetFiles(sourcePath, SearchOption.AllDirectories, out contentSize).Count();
                        folders = IO.Directory.GetFolders(sourcePath, SearchOption.AllDirectories).Count();
                        break;
                    // Here the source path is a file, so the size is that file's length and the
                    // count is one file.
                    case Res.TRAVERSAL_FILE: //Single File - case would be file name itself
                        contentSize = IO.File.GetFileLength(sourcePath);
                        files = 1;
                        folders = 0;
                        break;
                    case Res.TRAVERSAL_FILE2: //Files only
                        files = IO.File.GetFiles(sourcePath, SearchOption.AllDirectories, out contentSize).Count();
                        folders = 0;
                        break;
                    case Res.TRAVERSAL_FOLDER: //Folders only
                        contentSize = 0;
                        files = 0;
                        folders = IO.Directory.GetFolders(sourcePath, SearchOption.AllDirectories).Count();
                        break;
                    case Res.TRAVERSAL_NONE: //Files immediatly stored under "Base Source path"
                        files = IO.File.GetFiles(sourcePath, SearchOption.TopDirectoryOnly, out contentSize).Count();
                        folders = 0;
                        break;
                    default:
                        files = 0;
                        folders = 0;
                        contentSize = 0;
                        break;
                }
            }
            catch (Exception)
            {
                files = 0;
                folders = 0;
                contentSize = 0;
            }
            finally
            {
                display = string.Format(Res.DISPLAY_CONTENT_FORMAT, files, folders, CalcuateDisplaySize(contentSize));
            }
            return display;
        }

        private string GetDisplay(DataRow row)
        {
            String display = Res.DISPLAY_CONTENT;
            try
            {
                // The row holds sizes and counts as strings, so the string overload formats the
                // size.
                String files = row[Res.COL_FILES_INFO].ToString();
                String folders = row[Res.COL_FOLDERS_INFO].ToString();
                String ContentSize = row[Res.COL_CONTENT_SIZE].ToString();
                display = string.Format(Res.DISPLAY_CONTENT_FORMAT, files, folders, CalcuateDisplaySize(ContentSize));
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.STATUS_ERROR_TITLE, Res.SUBJCT_DISPLAY_ERROR, ex.Message);
                // If formatting fails, a fixed display text is used so the row can still be added.
                display = Res.DISPLAY_CONTENT_FIXED;
            }
            return display;
        }

        private string CalcuateDisplaySize(long sizeValue)
        {
            String result = Res.DISPLAY_NODATA;
            try
            {
                // A size of zero shows as no data rather than as 0 bytes.
                if (sizeValue != 0)
                {
                    result = IO.File.StrFormatByteSize(sizeValue);
                }
            }
            catch (Exception)
            {
                result = Res.DISPLAY_NODATA;
            }
            return result;
        }
        private string CalcuateDisplaySize(String sizeValue)
        {
            String result = Res.DISPLAY_NODATA;

            try
            {
                if (String.IsNullOrEmpty(sizeValue) || sizeValue == Res.VALUE_ZERO)
                {
                    result = Res.DISPLAY_NODATA;
                }
                else
                {
                    // The inner test repeats the outer one, so it always passes the value itself;
                    // text that does not parse gives no data through the catch.
                    result = IO.File.StrFormatByteSize(Int64.Parse((String.IsNullOrEmpty(sizeValue) || sizeValue == Res.VALUE_ZERO) ? Res.VALUE_ZERO : sizeValue));
                }
            }
            catch (Exception)
            {
                result = Res.DISPLAY_NODATA;
            }
            return result;
        }

        private bool Validate(string AbsoluteFilePath)
        {
            // The task's own selected items file counts as invalid; both the combined path and the
            // plain joined path are checked.
            if (String.Equals(AbsoluteFilePath, System.IO.Path.Combine(TaskManager.TasksFolderPath, Res.ITEMS_SELECTED_FILE), StringComparison.InvariantCultureIgnoreCase) || Equals(AbsoluteFilePath, TaskManager.TasksFolderPath + Res.ITEMS_SELECTED_PATH))
            {
                return false;
            }
            return true;
        }
        /// <summary>Adds an item to be imported to the content database.
        /// </summary>
        /// <param name="itemImage">An image that represents the type of the item.</param>
        /// <param name="SourcePath">Source path of the item to be imported in a local file system.</param>
        /// <param name="DestinationPath">The destination path of the item to be imported in a document management solution.</param>
        /// <param name="check">A Boolean value indicating whether the item has to be imported or not. true, if the item has to be imported; false, otherwise.</param>
        /// <param name="createTopLevelFolder">A Boolean value indicating whether a folder has to be created for the item.</param>
        /// <param name="foldertraversaloption">Specifies whether folders only, files only, folders and files, no folders nor files or no content need to be imported.</param>
        /// <param name="type">The type of the item, whether a file or a folder.</param>
        /// <param name="contentsize">The size of the folders and files</param>
        /// <param name="updater">The updater manager to update the process status.</param>
        /// <param name="listID">The list ID of the Dockit® project.</param>
        /// <param name="listTitle">The list title to which the item is imported in Dockit® project.</param>
        /// <param name="personalSite">The personal site of the Dockit® project.</param>
        /// <returns>A Boolean value specifying whether the item has been imported or not. true, if the item has been imported; false, otherwise.</returns>
        public Boolean Add(Bitmap itemImage, String SourcePath, String DestinationPath, Boolean check, String createTopLevelFolder, String foldertraversaloption, String type, out long contentsize, String listID, String listTitle, string personalSite = "", ProcessStatusUpdater updater = null)
        {
            // The lookup needs the primary key set in the constructor for these task types; for
            // others Find throws.
            DataRow row = m_DataTable.Rows.Find(new object[] { SourcePath, DestinationPath });
            contentsize = 0;
            DataRow drow;
            // The new index is one more than the last row's, using its original value if that row
            // was deleted. With no rows it starts at 1, and rows deleted earlier leave gaps.
            double orderIndex = m_DataTable.Rows.Count;
            if (orderIndex == 0)
            {
                orderIndex = 1;
            }
            else
            {
                drow = m_DataTable.Rows[m_DataTable.Rows.Count - 1];
                if (drow.RowState == DataRowState.Deleted)
                    orderIndex = Convert.ToDouble(drow[Res.COL_ORDER_INDEX, DataRowVersion.Original]) + 1;
                else
                    orderIndex = Convert.ToDouble(drow[Res.COL_ORDER_INDEX, DataRowVersion.Default]) + 1;
            }

            // A source and destination pair that already exists is not added again and gives false
            // with a content size of 0; the file system is walked only for new pairs.
            if (row == null)
            {
                int file, folder;
                long datasize = 0;
                if (updater != null)
                    updater.OnProcessStatusUpdate(Res.PROCESS_MSG_ITEM_READ_SIZE);
                String contentInfo = GetContentValues(SourcePath, foldertraversaloption, out file, out folder, out datasize);
                contentsize = datasize;
                row = m_DataTable.NewRow();
                row[Res.COL_ORDER_INDEX] = orderIndex;
                row[Res.COL_CHECK] = check;
                row[Res.COL_ITEM_IMAGE] = itemImage;
                row[Res.COL_SOURCE_PATH] = SourcePath;
                row[Res.COL_DESTINATION_PATH] = DestinationPath;
                row[Res.COL_CREATE_TOP_LEVEL_FOLDER] = createTopLevelFolder;
                row[Res.COL_FOLDER_OPTION] = foldertraversaloption;
                row[Res.COL_TYPE] = type;
                row[Res.COL_CONTENT_SIZE] = contentsize;
                row[Res.COL_FOLDERS_INFO] = folder;
                row[Res.COL_FILES_INFO] = file;
                row[Res.COL_USER_DISPLAY] = contentInfo;
                row[Res.COL_LIST_ID] = listID;
                row[Res.COL_LIST_TITLE] = listTitle;

                // The personal site column exists only for this task type, so it is set only then.
                if (m_TaskType == Res.TASK_SHAREPOINT1013)
                {
                    row[Res.COL_PERSONAL_SITE] = personalSite;
                }

                m_DataTable.Rows.Add(row);
                return true;
            }
            return false;
        }
        /// <summary>Modifies the folder options for the 'Create folder top level' and 'Folder traversal options'.
        /// </summary>
        /// <param name="sourcePath">The source path of the item to be imported in a local file system.</param>
        /// <param name="DestinationPath">The destination path of the item to be imported in a document management solution.</param>
        /// <param name="createTopLevelFolder">A Boolean value indicating whether a folder has to be created for the item.</param>
        /// <param name="foldertraversaloption">Specifies whether folders only, files only, folders and files, no folders nor files or no content need to be imported.</param>
        /// <returns>A Boolean value specifying whether the folder options has been modified or not. true, if the options has been modified; false, otherwise.</returns>
        public Boolean ModifyOptions(String sourcePath, String DestinationPath, String createTopLevelFolder, String foldertraversaloption)
        {
            try
            {
                // Only the two folder option columns change; the size and count columns keep their
                // old values.
                DataRow row = m_DataTable.Rows.Find(new object[] { sourcePath, DestinationPath });
                if (row != null)
                {
                    row[Res.COL_CREATE_TOP_LEVEL_FOLDER] = createTopLevelFolder;
                    row[Res.COL_FOLDER_OPTION] = foldertraversaloption;
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.FUNC_ERROR_TITLE, Res.SUBJCT_METADATA_ERROR, ex.Message);
                return false;
            }
        }
        /// <summary>Removes all item details added to the content database.
        /// </summary>
        public void Clear()
        {
            m_DataTable.Clear();
        }
        /// <summary>Removes the details of the specified item from the content database.
        /// </summary>
        /// <param name="sourcePath">The source path of the item to be removed.</param>
        /// <param name="destinationPath">The destination path of the item to be removed.</param>
        public void Remove(String sourcePath, String destinationPath)
        {
            DataRow row = m_DataTable.Rows.Find(new object[] { sourcePath, destinationPath });
            if (row != null)
                row.Delete();
        }

        /// <summary>Saves the details of the items to import to the content database specified.
        /// </summary>
        public void Save()
        {
            try
            {
                // Only these two task types are written to a file; for any other type Save does
                // nothing.
                if (m_TaskType != Res.TASK_COMMAND_LINE && m_TaskType != Res.TASK_SHAREPOINT1013)
                    return;

                // If no delimiter is configured, a fixed fallback is used so that the columns stay
                // separated.
                string textDelimiter = new ProductSettings().JetTextDelimiter;
                if ((textDelimiter == string.Empty))
                {
                    textDelimiter = Res.BIJECTION;
                }
                // FileMode.Create truncates any existing file. The file is written in Unicode with
                // the header line first, and its field order must match the field counts that Read
                // accepts.
                using (FileStream fileStream = new FileStream(m_FilePath, FileMode.Create))
                {
                    using (StreamWriter writer = new StreamWriter(fileStream, System.Text.Encoding.Unicode))
                    {
                        if (m_TaskType == Res.TASK_SHAREPOINT1013)
                        {
                            writer.WriteLine(String.Format(Res.FORMAT_1013, new object[] { Res.COL_SOURCE_PATH, textDelimiter, Res.COL_DESTINATION_PATH, textDelimiter, Res.COL_CHECK, textDelimiter, Res.COL_CREATE_TOP_LEVEL_FOLDER, textDelimiter, Res.COL_FOLDER_OPTION, textDelimiter, Res.COL_TYPE, textDelimiter, Res.COL_CONTENT_SIZE, textDelimiter, Res.COL_FILES_INFO, textDelimiter, Res.COL_FOLDERS_INFO, textDelimiter, Res.COL_PERSONAL_SITE, textDelimiter, Res.COL_LIST_ID, textDelimiter, Res.COL_LIST_TITLE }));
                        }
                        else
                        {
                            writer.WriteLine(String.Format(Res.FORMAT_OTHERS, new object[] { Res.COL_SOURCE_PATH, textDelimiter, Res.COL_DESTINATION_PATH, textDelimiter, Res.COL_CHECK, textDelimiter, Res.COL_CREATE_TOP_LEVEL_FOLDER, textDelimiter, Res.COL_FOLDER_OPTION, textDelimiter, Res.COL_TYPE, textDelimiter, Res.COL_CONTENT_SIZE, textDelimiter, Res.COL_FILES_INFO, textDelimiter, Res.COL_FOLDERS_INFO, textDelimiter, Res.COL_LIST_ID, textDelimiter, Res.COL_LIST_TITLE }));
                        }
                        // Rows are written sorted by order index, which keeps the order shown in
                        // the list; Select leaves out deleted rows.
                        foreach (DataRow row in m_DataTable.Select("", Res.COL_ORDER_INDEX))
                        {
                            if (m_TaskType == Res.TASK_SHAREPOINT1013)
                            {
                                writer.WriteLine(String.Format(Res.FORMAT_1013, new object[] { row[Res.COL_SOURCE_PATH].ToString(), textDelimiter, row[Res.COL_DESTINATION_PATH].ToString(), textDelimiter, row[Res.COL_CHECK].ToString(), textDelimiter, row[Res.COL_CREATE_TOP_LEVEL_FOLDER].ToString(), textDelimiter, row[Res.COL_FOLDER_OPTION].ToString(), textDelimiter, row[Res.COL_TYPE].ToString(), textDelimiter, row[Res.COL_CONTENT_SIZE].ToString(), textDelimiter, row[Res.COL_FILES_INFO].ToString(), textDelimiter, row[Res.COL_FOLDERS_INFO].ToString(), textDelimiter, row[Res.COL_PERSONAL_SITE].ToString(), textDelimiter, row[Res.COL_LIST_ID].ToString(), textDelimiter, row[Res.COL_LIST_TITLE].ToString() }));
                            }
                            else
                            {
                                writer.WriteLine(String.Format(Res.FORMAT_OTHERS, new object[] { row[Res.COL_SOURCE_PATH].ToString(), textDelimiter, row[Res.COL_DESTINATION_PATH].ToString(), textDelimiter, row[Res.COL_CHECK].ToString(), textDelimiter, row[Res.COL_CREATE_TOP_LEVEL_FOLDER].ToString(), textDelimiter, row[Res.COL_FOLDER_OPTION].ToString(), textDelimiter, row[Res.COL_TYPE].ToString(), textDelimiter, row[Res.COL_CONTENT_SIZE].ToString(), textDelimiter, row[Res.COL_FILES_INFO].ToString(), textDelimiter, row[Res.COL_FOLDERS_INFO].ToString(), textDelimiter, row[Res.COL_LIST_ID].ToString(), textDelimiter, row[Res.COL_LIST_TITLE].ToString() }));
                            }
                        }
                        writer.Flush();
                        writer.Close();
                    }

                    fileStream.Close();
                }


            }
            catch (Exception ex)
            {
                // Any write failure is only logged, so the caller is not told that saving failed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Res.FUNC_ERROR_TITLE, Res.SUBJCT_FILE_ERROR, ex.Message);
            }
        }
    }
}
