/*
 * Holds a DataTable of file entries for an import or export listing. Rows come from an XML log
 * through LoadFromXml or are added one at a time through AddEntry. SetEntryFlag and RemoveEntry
 * change rows that already exist, and ExportToFile writes the table to a delimited text file at
 * ExportPath. The constructor fixes the column set that every other method indexes into, and the
 * import type passed to it decides how LoadFromXml builds its summary totals.
 */
using System;
using System.Data;
using System.Linq;
using System.Xml;
using Pelvera.Windows.Application.Logging;
using System.IO;

namespace Export.Data
{
    public partial class FileEntryTable
    {
        /// <summary>
        /// The single store for every row. It is built in the constructor and only emptied by
        /// ClearEntries, so it is not null for any method here.
        /// </summary>
        private DataTable entries;
        /// <summary>
        /// Source read by LoadFromXml; set only by the constructor.
        /// </summary>
        private string xmlFilePath = string.Empty;
        /// <summary>
        /// Target file for ExportToFile, which replaces any file already at this path.
        /// </summary>
        private string exportPath = string.Empty;
        private string comment = string.Empty;
        /// <summary>
        /// Compared in LoadFromXml to decide whether the count and total columns are computed or
        /// left empty.
        /// </summary>
        private string importType = string.Empty;

        internal FileEntryTable(string type, string filePath)
        {
            importType = type;
            xmlFilePath = filePath;
            // Columns built with an empty expression are plain stored columns. Those marked
            // MappingType.Hidden are kept out of the table's normal XML column mapping but can
            // still be read and written by name like the others.
            entries = new DataTable();
            entries.Columns.Add(new DataColumn(ImportMessages.ф(), typeof(int)));
            entries.Columns.Add(new DataColumn(ImportMessages.bco(), typeof(bool)));
            entries.Columns.Add(new DataColumn(ImportMessages.φ(), typeof(string), "", MappingType.Hidden));
            entries.Columns.Add(new DataColumn(ImportMessages.т(), typeof(string), ""));
            entries.Columns.Add(new DataColumn(ImportMessages.у(), typeof(string), ""));
            entries.Columns.Add(new DataColumn(ImportMessages.bec(), typeof(string), "", MappingType.Hidden));
            entries.Columns.Add(new DataColumn(ImportMessages.bed(), typeof(string), "", MappingType.Hidden));
            entries.Columns.Add(new DataColumn(ImportMessages.bee(), typeof(string), "", MappingType.Hidden));
            entries.Columns.Add(new DataColumn(ImportMessages.п(), typeof(string)));
            entries.Columns.Add(new DataColumn(ImportMessages.р(), typeof(string), "", MappingType.Hidden));
            entries.Columns.Add(new DataColumn(ImportMessages.bef(), typeof(string)));
            entries.Columns.Add(new DataColumn(ImportMessages.beh(), typeof(string)));
            entries.Columns.Add(new DataColumn(ImportMessages.beg(), typeof(string)));
            entries.Columns.Add(new DataColumn(ImportMessages.bei(), typeof(string)));
            entries.Columns.Add(new DataColumn(ImportMessages.bej(), typeof(string)));
            entries.Columns.Add(new DataColumn(ImportMessages.Ё(), typeof(string)));
            entries.Columns.Add(new DataColumn(ImportMessages.ο(), typeof(string), "", MappingType.Hidden));
            entries.Columns.Add(new DataColumn(ImportMessages.ώ(), typeof(string), "", MappingType.Hidden));
            entries.Columns.Add(new DataColumn(ImportMessages.π(), typeof(string), "", MappingType.Hidden));
            // The first column numbers rows by itself starting at 1, so rows added without a value
            // for it, as in LoadFromXml, still get increasing ids.
            entries.Columns[ImportMessages.ф()].AutoIncrement = true;
            entries.Columns[ImportMessages.ф()].AutoIncrementSeed = 1L;
            entries.Columns[ImportMessages.ф()].AutoIncrementStep = 1L;
        }


        /// <summary>
        /// Property
        /// </summary>
        public DataTable Entries
        {
            // Hands out the live table, so changes made by a caller show up in every method here.
            get
            {
                return entries;
            }
        }

        /// <summary>
        /// Must be set to a writable path before ExportToFile is called.
        /// </summary>
        public string ExportPath
        {
            get
            {
                return exportPath;
            }
            set
            {
                exportPath = value;
            }
        }

        /// <summary>
        /// Property
        /// </summary>
        public string Comment
        {
            get
            {
                return comment;
            }
            set
            {
                comment = value;
            }
        }

        /// <summary>
        /// This method is used to add new row into the DataTable
        /// </summary>
        public bool AddEntry(bool isChecked, string exportFilePath, string folderName, string columnValue, string fileSize, string importedFilePath, string importStatus, string customColumnValue)
        {
            // Rows.Find searches by the table's primary key, so the two values must match the key
            // columns in count and order. A match means the entry is already listed.
            DataRow existingRow = entries.Rows.Find(new object [] { folderName, columnValue });

            DataRow lastRow;
            // The next id is one past the last row's id, not the row count. For example, if the
            // last row has id 5 after earlier removals, the new row gets 6.
            double counter = entries.Rows.Count;
            if (counter == 0d)
            {
                counter = 1d;
            }
            else
            {
                lastRow = entries.Rows[(entries.Rows.Count - 1)];
                counter = (Convert.ToDouble(lastRow[ImportMessages.ф()]) + 1d);
            }

            if (existingRow == null)
            {
                existingRow = entries.NewRow();
                // Setting the id here overrides the auto-increment value with the counter worked
                // out above.
                existingRow[ImportMessages.ф()] = counter;
                existingRow[ImportMessages.bco()] = isChecked;
                existingRow[ImportMessages.ї()] = exportFilePath;
                existingRow[ImportMessages.п()] = folderName;
                existingRow[ImportMessages.р()] = columnValue;
                existingRow[ImportMessages.auw()] = fileSize;
                existingRow[ImportMessages.ј()] = importedFilePath;
                existingRow[ImportMessages.bcm()] = importStatus;
                existingRow[ImportMessages.bcn()] = customColumnValue;
                entries.Rows.Add(existingRow);
                // True only when a new row was added. A duplicate key gives false and leaves the
                // table unchanged.
                return true;
            }
            return false;
        }

        /// <summary>
        /// Method to add new row into the DataTable
        /// </summary>
        public bool AddEntry(bool isChecked, string exportFilePath, string columnValue, string fileSize, string importedFilePath, string importStatus, string customColumnValue)
        {
            // This overload looks rows up by a single key value, so it relies on a one-column
            // primary key, unlike the two-value overload above.
            DataRow existingRow = entries.Rows.Find(new object [] { columnValue });

            DataRow lastRow;
            double counter = entries.Rows.Count;
            if (counter == 0d)
            {
                counter = 1d;
            }
            else
            {
                lastRow = entries.Rows[(entries.Rows.Count - 1)];
                // Same numbering rule as the other overload: the last row's id plus one, or 1 when
                // the table is empty.
                counter = (Convert.ToDouble(lastRow[ImportMessages.ф()]) + 1d);
            }

            if (existingRow == null)
            {
                existingRow = entries.NewRow();
                existingRow[ImportMessages.ф()] = counter;
                existingRow[ImportMessages.bco()] = isChecked;
                existingRow[ImportMessages.ї()] = exportFilePath;
                existingRow[ImportMessages.р()] = columnValue;
                existingRow[ImportMessages.auw()] = fileSize;
                existingRow[ImportMessages.ј()] = importedFilePath;
                existingRow[ImportMessages.bcm()] = importStatus;
                existingRow[ImportMessages.bcn()] = customColumnValue;
                entries.Rows.Add(existingRow);
                return true;
            }
            // False means a row with this key already existed and nothing was written.
            return false;
        }

        /// <summary>
        /// This method is used to set the check status of the matching row
        /// </summary>
        public void SetEntryFlag(bool blnCheckStatus, string strExportFilePath, string strImportedFolderName, string strColumnValue = "")
        {
            // Only the first matching row gets the new check status, even if several rows match.
            DataRow sdt = null;
            try
            {
                if ((entries != null))
                {
                    // All three comparisons ignore case under invariant culture. The column value
                    // is matched against one column and the folder name against another, as the
                    // where clause shows. With the default empty strColumnValue, only rows whose
                    // matched column is empty or DBNull qualify, because DBNull.ToString() gives
                    // an empty string.
                    var result = (from IsCheckRow in entries.Rows.Cast<DataRow>()
                                  where string.Equals(IsCheckRow[ImportMessages.п()].ToString(), strColumnValue, StringComparison.InvariantCultureIgnoreCase) && string.Equals(IsCheckRow[ImportMessages.р()].ToString(), strImportedFolderName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(IsCheckRow[ImportMessages.φ()].ToString(), strExportFilePath, StringComparison.InvariantCultureIgnoreCase)
                                  select IsCheckRow);
                    // No match is not an error. The method returns without changing anything.
                    if (result.Count() > 0)
                    {
                        sdt = result.First();
                        if ((sdt != null))
                        {
                            sdt[ImportMessages.bco()] = blnCheckStatus;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors from the lookup or the assignment are logged with the export path and are
                // not rethrown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bek(), ImportMessages.bem(), new [] { strExportFilePath, ex.Message });
            }
        }

        /// <summary>
        /// This method is used to remove the selected item
        /// </summary>
        /// <param name="strExportFileName"></param>
        /// <param name="exportedListFolder"></param>
        /// <param name="strColumnValue"></param>
        public void RemoveEntry(string strExportFileName, string exportedListFolder, string strColumnValue)
        {
            // The lookup uses the file name and list folder as a two-part key. The third parameter
            // plays no part in finding the row.
            DataRow row = entries.Rows.Find(new object [] { strExportFileName, exportedListFolder });
            if (row != null)
            {
                row.Delete();
                // AcceptChanges after Delete removes the row from the table for good rather than
                // leaving it marked as deleted. This also accepts any other changes still pending
                // in the table.
                entries.AcceptChanges();
            }
        }

        /// <summary>
        /// Method to remove the selected item
        /// </summary>
        public void RemoveEntry(string strColumnValue, string strExportFileName)
        {
            // Looks up by the single key value. The file name argument is not used in the search.
            DataRow row = entries.Rows.Find(new object [] { strColumnValue });
            if (row != null)
            {
                row.Delete();
                entries.AcceptChanges();
            }
        }

        /// <summary>
        /// Method to export the import log .
        /// </summary>
        public void ExportToFile()
        {
            global::Contracts.SessionRecorder recorder = null;
            try
            {
                recorder = new global::Contracts.SessionRecorder();
                // An empty delimiter from the recorder is replaced by a fixed fallback, so every
                // line always has a separator.
                string header = recorder.GetListDelimiter();
                if (header == string.Empty)
                {
                    header = ImportMessages.н();
                }

                // FileMode.Create makes a new file or truncates an existing one, so each export
                // replaces the previous contents.
                using (FileStream fs = new FileStream(exportPath, FileMode.Create))
                {
                    // Written as UTF-16 (Encoding.Unicode), which puts a byte order mark at the
                    // start of the file.
                    using (StreamWriter w = new StreamWriter(fs, System.Text.Encoding.Unicode))
                    {
                        // The header line and each data line use the same format string, with the
                        // delimiter as argument 0 and twelve values after it, so header names and
                        // row values line up column by column.
                        w.WriteLine(string.Format(ImportMessages.bel(), header, ImportMessages.bco(), ImportMessages.φ(), ImportMessages.п(), ImportMessages.р(), ImportMessages.т(), ImportMessages.у(), ImportMessages.bec(), ImportMessages.bed(), ImportMessages.bee(), ImportMessages.ο(), ImportMessages.ώ(), ImportMessages.π()));
                        // Rows come out in the order they sit in the table. Values of any type are
                        // written through ToString, so booleans appear as True or False and DBNull
                        // appears as an empty field.
                        foreach (DataRow row in entries.Rows)
                        {
                            w.WriteLine(string.Format(ImportMessages.bel(), header, row[ImportMessages.bco()].ToString(), row[ImportMessages.φ()].ToString(), row[ImportMessages.п()].ToString(), row[ImportMessages.р()].ToString(), row[ImportMessages.т()].ToString(), row[ImportMessages.у()].ToString(), row[ImportMessages.bec()].ToString(), row[ImportMessages.bed()].ToString(), row[ImportMessages.bee()].ToString(), row[ImportMessages.ο()].ToString(), row[ImportMessages.ώ()].ToString(), row[ImportMessages.π()].ToString()));
                        }
                        w.Flush();
                        w.Close();
                    }
                    fs.Close();
                }
            }
            catch (global::System.Exception ex)
            {
                // Failures while opening or writing are logged and swallowed, so the caller gets
                // no sign that the export failed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bek(), ImportMessages.Њ(), new [] { ex.Message });
            }
        }

        /// <summary>
        /// Method to clear the datatable
        /// </summary>
        public void ClearEntries()
        {
            // Removes every row but keeps the column layout built in the constructor.
            entries.Clear();
        }

        /// <summary>
        /// Method to read the import logs
        /// </summary>
        internal bool LoadFromXml()
        {
            // Returns true when the whole file was read and false when any exception was logged.
            // Rows added before a failure stay in the table.
            try
            {
                System.Xml.XmlReaderSettings settings = new XmlReaderSettings();
                // Whitespace nodes are skipped so Read lands on elements and text without empty
                // nodes in between.
                settings.IgnoreWhitespace = true;
                using (XmlReader xr = XmlReader.Create(xmlFilePath, settings))
                {
                    while (xr.Read())
                    {
                        // The element name is matched ignoring case, and all other nodes are
                        // passed over.
                        if (xr.NodeType == XmlNodeType.Element && string.Equals(xr.Name, ImportMessages.υ(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (xr.HasAttributes)
                            {
                                // An element is kept only when at least one of these four counts
                                // is non-zero, so entries whose counts are all 0 never become
                                // rows. A missing attribute makes int.Parse throw, which ends the
                                // whole load through the catch below.
                                if (int.Parse(xr.GetAttribute(ImportMessages.ϊ())) != 0 || int.Parse(xr.GetAttribute(ImportMessages.ύ())) != 0 || int.Parse(xr.GetAttribute(ImportMessages.ν())) != 0 || int.Parse(xr.GetAttribute(ImportMessages.ς())) != 0)
                                {
                                    string strColumnValue = string.Empty;
                                    string strFilePath = string.Empty;
                                    string strImportedFolderPath = string.Empty;
                                    string strExportedListFolder = string.Empty;
                                    string strImportedDate = string.Empty;
                                    string strCreatedDate = string.Empty;
                                    string strErrorCount = string.Empty;
                                    string strModifiedDate = string.Empty;
                                    string strCheckInDate = string.Empty;
                                    string strCreatedVersionTotal = string.Empty;
                                    string strConflictTotal = string.Empty;
                                    string strConflictVersionTotal = string.Empty;
                                    string strTotal = string.Empty;
                                    string sbFileSize = string.Empty;
                                    int exportedIndex = 0;
                                    double createdCount = 0;
                                    double modifiedCount = 0;
                                    double conflictCount = 0;
                                    double notImportedCount = 0;
                                    double totalCount = 0;
                                    double createdVersionCount = 0;
                                    double modifiedVersionCount = 0;
                                    double conflictVersionCount = 0;
                                    double totalversionCount = 0;
                                    DataRow row = null;
                                    // The numeric fields are parsed with the current culture, so
                                    // the decimal separator in the file has to match the culture
                                    // the program runs under.
                                    exportedIndex = int.Parse(xr.GetAttribute(ImportMessages.φ()));
                                    strFilePath = xr.GetAttribute(ImportMessages.χ());
                                    strColumnValue = xr.GetAttribute(ImportMessages.ψ());
                                    createdCount = double.Parse(xr.GetAttribute(ImportMessages.ό()));
                                    modifiedCount = double.Parse(xr.GetAttribute(ImportMessages.ω()));
                                    createdVersionCount = double.Parse(xr.GetAttribute(ImportMessages.ϊ()));
                                    modifiedVersionCount = double.Parse(xr.GetAttribute(ImportMessages.ύ()));
                                    conflictCount = double.Parse(xr.GetAttribute(ImportMessages.ο()));
                                    notImportedCount = double.Parse(xr.GetAttribute(ImportMessages.ώ()));
                                    conflictVersionCount = double.Parse(xr.GetAttribute(ImportMessages.ν()));
                                    totalversionCount = double.Parse(xr.GetAttribute(ImportMessages.ς()));
                                    strImportedFolderPath = xr.GetAttribute(ImportMessages.Ђ()).ToString();
                                    strExportedListFolder = xr.GetAttribute(ImportMessages.Ѓ()).ToString();
                                    // The size attribute is read as a byte count and stored as
                                    // readable text through FormatSize.
                                    sbFileSize = FormatSize(double.Parse(xr.GetAttribute(ImportMessages.Ё())));
                                    // The created value is parsed and written back as text, so it
                                    // is stored as a number in the current culture's format rather
                                    // than the raw attribute text.
                                    strCreatedDate = double.Parse(xr.GetAttribute(ImportMessages.π())).ToString();
                                    strCheckInDate = xr.GetAttribute(ImportMessages.Є());
                                    strModifiedDate = xr.GetAttribute(ImportMessages.Ѕ());
                                    strImportedDate = xr.GetAttribute(ImportMessages.І());
                                    // Both comparisons use the same value, so the summary strings
                                    // are computed only when importType differs from it. Otherwise
                                    // they all stay empty.
                                    if (importType != ImportMessages.һ() && importType != ImportMessages.һ())
                                    {
                                        // For example, with 2 created versions and 1 conflict,
                                        // totalCount is 3.
                                        totalCount = (createdVersionCount + conflictCount);
                                        // Whether the file at the entry's path still exists on
                                        // disk decides which set of totals is shown.
                                        if (File.Exists(strFilePath))
                                        {
                                            strErrorCount = string.Empty;
                                            strCreatedVersionTotal = createdVersionCount.ToString();
                                            strConflictTotal = conflictCount.ToString();
                                            strConflictVersionTotal = conflictVersionCount.ToString();
                                            strTotal = totalCount.ToString();
                                        }
                                        else
                                        {
                                            // The error figure is created plus modified minus one,
                                            // or a fixed text when both are zero. For example, 3
                                            // and 2 give "4".
                                            strErrorCount = ((modifiedCount + createdCount) == 0 ? ImportMessages.beb() : ((modifiedCount + createdCount) - 1).ToString());
                                            strCreatedVersionTotal = (createdVersionCount + modifiedVersionCount).ToString();
                                            strConflictTotal = (conflictCount + notImportedCount).ToString();
                                            strConflictVersionTotal = (conflictVersionCount + totalversionCount).ToString();
                                            // This total adds modified versions and not-imported
                                            // items to the base total. For example, a base of 3
                                            // plus 4 and 3 gives "10".
                                            strTotal = (totalCount + modifiedVersionCount + notImportedCount).ToString();
                                        }
                                    }
                                    // The id column is left unset, so auto-increment numbers the
                                    // row.
                                    row = entries.NewRow();
                                    // The integer index is stored in a string column and becomes
                                    // its text form.
                                    row[ImportMessages.φ()] = exportedIndex;
                                    row[ImportMessages.bco()] = true;
                                    row[ImportMessages.п()] = strFilePath;
                                    row[ImportMessages.р()] = strColumnValue;
                                    row[ImportMessages.т()] = strImportedFolderPath;
                                    row[ImportMessages.у()] = strExportedListFolder;
                                    row[ImportMessages.bec()] = strCheckInDate;
                                    row[ImportMessages.bed()] = strModifiedDate;
                                    row[ImportMessages.bee()] = strImportedDate;
                                    row[ImportMessages.bef()] = strErrorCount;
                                    row[ImportMessages.beg()] = strConflictTotal;
                                    row[ImportMessages.beh()] = strTotal;
                                    row[ImportMessages.bei()] = strCreatedVersionTotal;
                                    row[ImportMessages.bej()] = strConflictVersionTotal;
                                    row[ImportMessages.Ё()] = sbFileSize;
                                    row[ImportMessages.π()] = strCreatedDate;
                                    row[ImportMessages.ο()] = conflictCount.ToString();
                                    row[ImportMessages.ώ()] = notImportedCount.ToString();
                                    entries.Rows.Add(row);
                                }
                            }
                        }
                    }
                }
            }
            catch (global::System.Exception ex)
            {
                // Parse failures, missing attributes and I/O errors all end up here. The load
                // stops at the element that failed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.bek(), ImportMessages.bcl(), new [] { ex.Message });
                return false;
            }
            return true;
        }

        /// <summary>
        /// Picks a unit by powers of 1024 and rounds the scaled value to one decimal place.
        /// Anything at or above 1024^3 stays in the largest unit.
        /// </summary>
        private string FormatSize(double size)
        {
            double bytes = Convert.ToDouble(size);
            string result = string.Empty;
            if (bytes < 1024)
            {
                // The decimal round uses midpoint-to-even by default, so 1.25 becomes 1.2. The
                // text uses the current culture's decimal separator.
                result = (Convert.ToString(global::System.Math.Round(Convert.ToDecimal(bytes), 1)) + ImportMessages.bdx());
            }
            else if (bytes < 1048576)
            {
                // For example, 1536 bytes falls in this range and becomes 1536 / 1024 = 1.5
                // followed by this unit's suffix.
                result = (Convert.ToString(global::System.Math.Round(Convert.ToDecimal((bytes / 1024)), 1)) + ImportMessages.bdy());
            }
            else if (bytes < 1073741824)
            {
                // Covers sizes from 1,048,576 up to but not including 1,073,741,824 bytes.
                result = (Convert.ToString(global::System.Math.Round(Convert.ToDecimal((bytes / 1048576)), 1)) + ImportMessages.bdz());
            }
            else
            {
                // Sizes of 1,073,741,824 bytes or more are divided by that value, so 2,147,483,648
                // becomes 2.
                result = (Convert.ToString(global::System.Math.Round(Convert.ToDecimal((bytes / 1073741824)), 1)) + ImportMessages.bea());
            }
            return result;
        }
    }
}
