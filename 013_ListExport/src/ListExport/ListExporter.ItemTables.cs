/*
 * Builds one metadata record per list item or document through the shared xmlHelper writer, and
 * keeps three in-memory DataTables that describe the export: a changed-files table keyed by path,
 * a folder-structure table, and an item report table keyed by path plus record key.
 * ExportListItems and FillExportRecord add fields, open a start tag, write one value per column
 * and close the tag. Along the way they set shared status fields such as result, modifiedStatus
 * and newVersionData, which AddOrUpdateItemRow and SaveItemRow later copy into report rows.
 * UpdateItemRow and AddSizeToParents roll export sizes up through ancestor rows by cutting the
 * last segment off the path and the record key. The Init methods must run before the row, load and
 * export methods, which use the tables they create; LoadFileTable and LoadFolderTable fill tables
 * from files through OleDb, and ExportFileList writes the changed-files table as delimited text.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Text;
using Diagnostics;
using Pelvera.SPListX.Exporting.Model;

namespace ListExport
{
    public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
    {
        #region Metadata Files
        #region All Listitem

        /// <summary>
        /// Writes the record for one item and returns its export size, which is the number of
        /// characters in all non-empty column values written. It also sets the shared fields result
        /// (1 on success, -1 on failure), modifiedStatus, newVersionData and itemCount. Exceptions
        /// inside are logged. One raised in the permission block reaches the outer catch, which
        /// leaves result untouched. One raised while writing the record sets result to -1.
        /// </summary>
        private double ExportListItems(RemoteSiteModel.ExportContext listItem, Hashtable fields, Hashtable dictStructureUrls, string metaDataFileName, string metaDataStorageFolderPath, System.Guid objectGuid, bool isBestVersion)
        {

            // Assigned only on the successful write path, so every failure returns 0.
            double totalItemExportSize = 0;

            // Only its length is used: it collects the text of each non-empty column value, so
            // values "abc" and "12" give a size of 5.
            StringBuilder sbAttachments = new StringBuilder();


            // ExportMetadata is called to create the writer when none exists. The permission block
            // below uses xmlHelper without its own null check, while the record block checks it
            // again and treats null as a failed item.
            if (xmlHelper == null)
            {
                ExportMetadata(listItem, objectGuid, "");
            }

            try
            {
                try
                {
                    // Reset for each item, so version text appended during this call is the only
                    // text that can reach newVersionData after the column loop.
                    stringBuilderForVersions = new System.Text.StringBuilder();
                    // Permission columns are written only when permissions, item permissions and
                    // list item versioning are all on. The inherited column also needs
                    // CreateInheritedColumn, and itemUniqueRoleAssignment picks which of two table
                    // texts it gets.
                    if (ExportSettings.PermissionOptions.ExportPermission && ExportSettings.PermissionOptions.ExportItemPermissions && CurrentFieldInfo.HasListItemVersioning())
                    {
                        xmlHelper.AddField(_CLM_UINC, currentItemGuid);
                        if (ExportSettings.PermissionOptions.CreateInheritedColumn)
                        {
                            if (itemUniqueRoleAssignment)
                                xmlHelper.AddField(_CLM_PINH, StringTable.ReadText192());
                            else
                                xmlHelper.AddField(_CLM_PINH, StringTable.ReadText193());
                        }
                    }
                    try
                    {
                        // With no writer or no column values the item is counted as failed, with
                        // the same error message and status as a write outside update-only mode.
                        if (xmlHelper != null && columnValues != null)
                        {
                            // Object type 1 is written with IsList false and, when physical files
                            // are exported, a document reference column. Every other type is
                            // written as a list entry with the folder columns below.
                            if (listItem.GetObjectType() == 1)
                            {
                                xmlHelper.IsList = false;
                            }
                            else
                            {
                                xmlHelper.IsList = true;
                            }
                            xmlHelper.AddField(_CLM_DOCIDVAL, metaDataFileName);

                            if (ExportSettings.FileOptions.ExportPhysicalFile && listItem.GetObjectType() == 1)
                            {
                                xmlHelper.AddField(_CLM_DOCREF, metaDataStorageFolderPath);
                            }
                            // metaDataFileName is cut before the last occurrence of the separator
                            // text, so a name of the form A, separator, B keeps only A. A name
                            // without the separator makes LastIndexOf return -1 and Remove throw,
                            // which the record catch turns into result -1.
                            if (listItem.GetObjectType() != 1)
                            {
                                metaDataFileName = metaDataFileName.Remove(metaDataFileName.LastIndexOf(StringTable.ReadStringAt784Len2()));
                                xmlHelper.AddField(_CLM_FOLDERVALPOL, metaDataFileName);
                                // The folder query value is taken from the first key when fields
                                // contains it, and from the fallback key otherwise. A missing or
                                // null value is written as an empty string, because the Hashtable
                                // indexer returns null for an absent key.
                                if (fields.Contains(StringTable.ReadText0262()))
                                {
                                    xmlHelper.AddField(_CLM_FOLDERQRY, fields[StringTable.ReadText0262()] != null ? fields[StringTable.ReadText0262()].ToString() : "");
                                }
                                else
                                {
                                    xmlHelper.AddField(_CLM_FOLDERQRY, fields[StringTable.ReadFallbackKeyText()] != null ? fields[StringTable.ReadFallbackKeyText()].ToString() : "");
                                }
                                // Trailing semicolons are dropped, so "a;b;;" is written as "a;b".
                                xmlHelper.AddField(_CLM_FOLDERCOLSVAL, metaDataStorageFolderPath.TrimEnd(';'));

                            }
                            // ReadStringValue takes the web URL from dictStructureUrls. It is
                            // added to every written record, whatever the object type.
                            string webURLForList = ReadStringValue(dictStructureUrls);
                            xmlHelper.AddField(_CLM_WEBURLVAL, webURLForList);
                            // Approval and user columns are added only for plain metadata exports
                            // of all user-defined columns. ParseDates and ResolveUserNames fill
                            // the four strings by reference, and each stays empty if they leave it
                            // unset.
                            if (ExportSettings.Metadata.MetadataType == MetadataOptions.ExportMetadataType.Metadata && ExportSettings.Metadata.ExportMetadataColumns == MetadataOptions.ExportMetadataColumnsOptions.ExportAllUserDefined)
                            {
                                string strComment = string.Empty;
                                string strContentApprovalStatus = string.Empty;
                                ParseDates(dictStructureUrls, listItem, ref strComment, ref strContentApprovalStatus);
                                xmlHelper.AddField(_CLM_APPROVALSTATUSVAL, strComment);
                                xmlHelper.AddField(_CLM_APPROVALSTATUSEXTS, strContentApprovalStatus);

                                string approvedBy = string.Empty;
                                string modifiedBy = string.Empty;
                                ResolveUserNames(dictStructureUrls, ref approvedBy, ref modifiedBy);
                                xmlHelper.AddField(_CLM_APPROVEDBY, approvedBy);
                                xmlHelper.AddField(_CLM_MODIFIEDBY, modifiedBy);
                            }
                            // Only update-only mode writes the record; otherwise the item is
                            // marked failed with the table's error message and status.
                            if (xmlHelper.UpdateOnly)
                            {
                                // The start tag must come after every AddField call and before the
                                // first WriteValue; CloseXMLTag after the loop ends the record.
                                xmlHelper.UpdateStartTag();
                                // A pending row count is reported once for the current list and
                                // the flag is cleared, so later items do not report it again.
                                if (xmlHelper.HasPendingRowCount)
                                {
                                    UpdateResultRowCount(ExportEnvironment.GetCurrentListUrl(), xmlHelper.RowCount);
                                    xmlHelper.HasPendingRowCount = false;
                                }
                                // Runs before the column loop, which reads columnValues by
                                // internal column name.
                                ApplyFieldValues(listItem, isBestVersion, fields, dictStructureUrls);
                                ColumnInfo columnInfo;
                                // Each column produces exactly one value: either the formatted
                                // value, or an empty string when the value is absent, empty or
                                // fails. This keeps the values aligned with the column order in
                                // ColumnList.
                                foreach (ColumnDefinition column in ColumnList.Columns)
                                {
                                    try
                                    {
                                        // currentColumnName holds the display name of the column
                                        // being written while the loop runs.
                                        currentColumnName = column.GetDisplayName();
                                        if (columnValues.ContainsKey(column.GetInternalName()))
                                        {
                                            columnInfo = (ColumnInfo)columnValues[column.GetInternalName()];
                                            // A null value, or one whose text is empty, is written
                                            // as an empty string and adds nothing to the size.
                                            if (columnInfo.DefaultValue != null && !String.IsNullOrEmpty(columnInfo.DefaultValue.ToString()))
                                            {

                                                WriteFieldValue(columnInfo, column);
                                                // The raw value's text, not the formatted output, is
                                                // what counts toward the size.
                                                sbAttachments.Append(columnInfo.DefaultValue.ToString());
                                            }
                                            else
                                            {
                                                xmlHelper.WriteValue("");
                                            }
                                        }
                                        else
                                        {
                                            xmlHelper.WriteValue("");
                                        }
                                    }
                                    catch (Exception exp)
                                    {
                                        // A failing column is logged and written as an empty
                                        // value. The loop continues with the next column.
                                        LogProvider.GetLogger().WriteToLog(StringTable.ReadText0302(), StringTable.ReadText0312(), exp.Message);
                                        xmlHelper.WriteValue("");
                                    }
                                }

                                // Cleared after the loop so currentColumnName does not keep naming
                                // the last column once the record is complete.
                                currentColumnName = "";
                                xmlHelper.CloseXMLTag();
                                // result 1 marks the item as written; itemCount counts only
                                // written items.
                                result = 1;
                                itemCount++;
                                // Leading dots are trimmed, so ".v1.v2" becomes "v1.v2". When the
                                // buffer is empty, newVersionData keeps whatever value it already
                                // had.
                                if (!String.IsNullOrEmpty(stringBuilderForVersions.ToString()))
                                    newVersionData = stringBuilderForVersions.ToString().TrimStart(new char[] { '.' });
                                // The status text is set when there is version data, when physical
                                // files are not exported, or when the environment's object type,
                                // not the item's, is other than 1.
                                if (!string.IsNullOrEmpty(newVersionData) || !ExportSettings.FileOptions.ExportPhysicalFile || ExportEnvironment.GetObjectType() != 1)
                                    modifiedStatus = StringTable.ReadStringAt32398Len34();
                                // The length goes through text and back to a double, so a length
                                // of 5 returns 5.0.
                                double.TryParse(sbAttachments.Length.ToString(), out totalItemExportSize);
                            }
                            else
                            {
                                result = -1;
                                tempErrorMessage = StringTable.ReadText0322();
                                modifiedStatus = StringTable.ReadText0332();
                            }
                        }
                        else
                        {
                            result = -1;
                            tempErrorMessage = StringTable.ReadText0322();
                            modifiedStatus = StringTable.ReadText0332();
                        }
                    }
                    catch (Exception exp)
                    {
                        result = -1;
                        modifiedStatus = StringTable.ReadText0332();
                        LogProvider.GetLogger().WriteToLog(StringTable.ReadText0302(), StringTable.ReadText0342(), exp);
                    }
                }
                catch (Exception exp)
                {
                    LogProvider.GetLogger().WriteToLog(StringTable.ReadText0352(), StringTable.ReadText0342(), exp);
                }
            }
            finally
            {
                // tempErrorMessage is a field that this method sets but never clears, so the test
                // uses whatever value it holds. When it is set, the status is forced to failure,
                // and the message with a table prefix is joined onto newVersionData by JoinPath.
                if (tempErrorMessage != string.Empty)
                {
                    modifiedStatus = StringTable.ReadText0332();
                    newVersionData = JoinPath(newVersionData, StringTable.ReadText0362() + tempErrorMessage);
                }
            }
            return totalItemExportSize;

        }


        /// <summary>
        /// FillExportRecord used for adding Metadata info for documents and file attachments
        /// </summary>
        private void FillExportRecord(RemoteSiteModel.ExportContext listItem, Hashtable fields, string metaDataFileName, string metaDataStorageFolderPath, Guid objectGuid, Dictionary<string, string> listFields)
        {
            // Unlike ExportListItems, this writes values taken from listFields, formats the date
            // and approver columns itself, and leaves result, itemCount and the size alone. A
            // missing writer is created first through ExportMetadata.
            if (xmlHelper == null)
            {
                ExportMetadata(listItem, objectGuid, "");
            }
            try
            {
                if (ExportSettings.PermissionOptions.ExportPermission && ExportSettings.PermissionOptions.ExportItemPermissions && CurrentFieldInfo.HasListItemVersioning())
                {
                    // The item unique id comes from GetItemUniqueId, using the value stored under
                    // a fixed key of fields; an absent key makes ToString throw, and the final
                    // catch skips the record. Names removed from ColumnList get no value in the
                    // loop below.
                    xmlHelper.AddField(_CLM_UINC, GetItemUniqueId(listItem, fields[StringTable.ReadStringAt1810Len4()].ToString()));
                    xmlHelper.ColumnList.Remove(StringTable.ReadText0242());

                    if (ExportSettings.PermissionOptions.CreateInheritedColumn)
                    {
                        xmlHelper.ColumnList.Remove(StringTable.ReadText0252());
                        if (itemUniqueRoleAssignment)
                            xmlHelper.AddField(_CLM_PINH, StringTable.ReadText192());
                        else
                            xmlHelper.AddField(_CLM_PINH, StringTable.ReadText193());
                    }
                }
                // Same split as ExportListItems: object type 1 is not a list and may get a
                // document reference, while other types get the folder columns.
                if (listItem.GetObjectType() == 1)
                {
                    xmlHelper.IsList = false;
                }
                else
                {
                    xmlHelper.IsList = true;
                }
                xmlHelper.AddField(_CLM_DOCIDVAL, metaDataFileName);
                if (ExportSettings.FileOptions.ExportPhysicalFile && listItem.GetObjectType() == 1)
                {
                    xmlHelper.AddField(_CLM_DOCREF, metaDataStorageFolderPath);
                }
                if (listItem.GetObjectType() != 1)
                {
                    // A file name without the separator text makes Remove throw; the whole record
                    // is skipped and only the message is logged.
                    metaDataFileName = metaDataFileName.Remove(metaDataFileName.LastIndexOf(StringTable.ReadStringAt784Len2()));

                    xmlHelper.AddField(_CLM_FOLDERVALPOL, metaDataFileName);
                    if (fields.Contains(StringTable.ReadText0262()))
                    {
                        xmlHelper.AddField(_CLM_FOLDERQRY, fields[StringTable.ReadText0262()] != null ? fields[StringTable.ReadText0262()].ToString() : "");
                    }
                    else
                    {
                        xmlHelper.AddField(_CLM_FOLDERQRY, fields[StringTable.ReadFallbackKeyText()] != null ? fields[StringTable.ReadFallbackKeyText()].ToString() : "");
                    }
                    xmlHelper.AddField(_CLM_FOLDERCOLSVAL, metaDataStorageFolderPath.TrimEnd(';'));
                }


                // Outside update-only mode, fields are added but no record is written.
                if (xmlHelper.UpdateOnly)
                {
                    // Excluded column names are taken out of ColumnList before the start tag, so
                    // the value loop writes nothing for them.
                    foreach (string path in xmlHelper.ExcludedColumns)
                    {
                        if (xmlHelper.ColumnList.Contains(path))
                            xmlHelper.ColumnList.Remove(path);
                    }
                    // The Dictionary indexer throws KeyNotFoundException when the web URL key is
                    // absent. Because the start tag has not been written yet, nothing of the
                    // record is output.
                    xmlHelper.AddField(_CLM_WEBURLVAL, listFields[StringTable.ReadText0272()]);

                    // Reused by every lookup below; each branch assigns it before it is read.
                    MetadataFormats customFormat;
                    if (ExportSettings.Metadata.MetadataType == MetadataOptions.ExportMetadataType.Metadata && ExportSettings.Metadata.ExportMetadataColumns == MetadataOptions.ExportMetadataColumnsOptions.ExportAllUserDefined)
                    {
                        // Each of the four values starts as the default text and keeps it when its
                        // key is absent from listFields.
                        string strComment = StringTable.ReadDefaultText();
                        string strContentApprovalStatus = StringTable.ReadDefaultText();
                        string approvedBy = StringTable.ReadDefaultText();
                        string modifiedBy = StringTable.ReadDefaultText();

                        if (listFields.ContainsKey(StringTable.ReadStringAt8Len16()))
                            strContentApprovalStatus = listFields[StringTable.ReadStringAt8Len16()];
                        // The approval status and modified-by values are copied as raw text, with
                        // no format lookup.
                        if (listFields.ContainsKey(StringTable.ReadStringAt7354Len22()))
                            modifiedBy = listFields[StringTable.ReadStringAt7354Len22()];

                        if (listFields.ContainsKey(StringTable.ReadDateFieldKey()))
                        {
                            // The presence of custom formats decides the lookup: with at least one
                            // configured, only FindCustomMetadataFormat is tried. When it finds
                            // nothing, the raw date text is used without trying the standard
                            // format.
                            if (ExportSettings.Metadata.MetadataCustomFormats.Count > 0)
                            {
                                customFormat = FindCustomMetadataFormat(StringTable.ReadStringAt37310Len26(), StringTable.ReadDateFieldKey());
                            }
                            else
                            {
                                customFormat = FindStandardMetadataFormat(StringTable.ReadDateFormatKey());
                            }
                            if (customFormat != null)
                            {
                                // FormatDateTime applies the found format's customFormat text to
                                // the stored date text.
                                strComment = FormatDateTime(customFormat.customFormat, listFields[StringTable.ReadDateFieldKey()]);
                            }
                            else
                            {
                                strComment = listFields[StringTable.ReadDateFieldKey()];
                            }
                        }
                        if (listFields.ContainsKey(StringTable.ReadStringAt7816Len20()))
                        {
                            if (ExportSettings.Metadata.MetadataCustomFormats.Count > 0)
                            {
                                customFormat = FindCustomMetadataFormat(StringTable.ReadStringAt36344Len30(), StringTable.ReadStringAt7816Len20());
                            }
                            else
                            {
                                customFormat = FindStandardMetadataFormat(StringTable.ReadUserFormatKey());
                            }
                            if (customFormat != null)
                            {
                                // A null result from LookupDirectoryPrincipal falls back to the
                                // raw approver text.
                                approvedBy = LookupDirectoryPrincipal(customFormat.customFormat, listFields[StringTable.ReadStringAt7816Len20()]);
                                if (approvedBy == null)
                                {
                                    approvedBy = listFields[StringTable.ReadStringAt7816Len20()];
                                }
                            }
                            else
                            {
                                approvedBy = listFields[StringTable.ReadStringAt7816Len20()];
                            }
                        }

                        // strComment holds the formatted date and is added under the approval
                        // status value column, next to the other three values.
                        xmlHelper.AddField(_CLM_APPROVALSTATUSVAL, strComment);
                        xmlHelper.AddField(_CLM_APPROVALSTATUSEXTS, strContentApprovalStatus);
                        xmlHelper.AddField(_CLM_APPROVEDBY, approvedBy);
                        xmlHelper.AddField(_CLM_MODIFIEDBY, modifiedBy);
                    }
                    // The start tag follows every AddField call and precedes the values written
                    // for ColumnList.
                    xmlHelper.UpdateStartTag();

                    // One value is written per remaining column name. The approver column goes
                    // through the user lookup, the date column through the date format, any other
                    // present key as its raw text, and an absent key as the default text. This
                    // keeps values aligned with columns.
                    foreach (string path in xmlHelper.ColumnList)
                    {
                        if (listFields.ContainsKey(path))
                        {
                            // These name tests ignore case under the invariant culture, so a
                            // column name that differs only in case from the table key still takes
                            // the formatted branch.
                            if (path.Equals(StringTable.ReadStringAt7816Len20(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (ExportSettings.Metadata.MetadataCustomFormats.Count > 0)
                                {
                                    customFormat = FindCustomMetadataFormat(StringTable.ReadStringAt36344Len30(), StringTable.ReadStringAt7816Len20());
                                }
                                else
                                {
                                    customFormat = FindStandardMetadataFormat(StringTable.ReadUserFormatKey());
                                }
                                if (customFormat != null)
                                {
                                    string userName = LookupDirectoryPrincipal(customFormat.customFormat, listFields[path]);
                                    if (userName == null)
                                    {
                                        userName = listFields[path];
                                    }
                                    xmlHelper.WriteValue(userName);
                                }
                                else
                                {
                                    xmlHelper.WriteValue(listFields[path]);
                                }
                            }
                            else if (path.Equals(StringTable.ReadDateFieldKey(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (ExportSettings.Metadata.MetadataCustomFormats.Count > 0)
                                {
                                    customFormat = FindCustomMetadataFormat(StringTable.ReadStringAt37310Len26(), StringTable.ReadDateFieldKey());
                                }
                                else
                                {
                                    customFormat = FindStandardMetadataFormat(StringTable.ReadDateFormatKey());
                                }
                                if (customFormat != null)
                                {
                                    xmlHelper.WriteValue(FormatDateTime(customFormat.customFormat, listFields[path]));
                                }
                                else
                                {
                                    xmlHelper.WriteValue(listFields[path]);
                                }
                            }
                            else
                            {
                                xmlHelper.WriteValue(listFields[path]);
                            }
                        }
                        else
                        {
                            // Absent values become the default text here, whereas ExportListItems
                            // writes an empty string.
                            xmlHelper.WriteValue(StringTable.ReadDefaultText());
                        }
                    }
                    xmlHelper.CloseXMLTag();


                }
            }
            catch (Exception exp)
            {
                // Only the message is logged; this method does not change result, modifiedStatus
                // or newVersionData on any path.
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText0282(), StringTable.ReadText0292(), exp.Message);
            }


        }
        #endregion
        #region Metadata File

        /// <summary>
        /// InitFileTable used for creating the changed files table
        /// </summary>
        private void InitFileTable()
        {
            // Replaces dtChanges with an empty table of four string columns keyed on the path
            // column; the key lets UpsertFileRow look rows up with a single-value Find.
            try
            {
                dtChanges = new DataTable();
                dtChanges.Columns.Add(new DataColumn(StringTable.ReadText411(), typeof(string)));
                dtChanges.Columns.Add(new DataColumn(StringTable.ReadText0072(), typeof(string)));
                dtChanges.Columns.Add(new DataColumn(StringTable.ReadText0082(), typeof(string)));
                dtChanges.Columns.Add(new DataColumn(StringTable.ReadText420(), typeof(string)));
                // With this key, adding a second row with the same path throws
                // ConstraintException, so UpsertFileRow updates an existing row instead of adding
                // one.
                dtChanges.PrimaryKey = new DataColumn[] { dtChanges.Columns[StringTable.ReadText411()] };
            }
            catch (System.Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0232(), exp.Message);
            }
        }

        /// <summary>
        /// Replaces xmlWsStructureTable with an empty table of four string columns keyed on its
        /// first column; LoadFolderTable fills it from the structure file.
        /// </summary>
        private void InitFolderTable()
        {
            try
            {
                xmlWsStructureTable = new DataTable();
                xmlWsStructureTable.Columns.Add(new DataColumn(StringTable.ReadText402(), typeof(string)));
                xmlWsStructureTable.Columns.Add(new DataColumn(StringTable.ReadText403(), typeof(string)));
                xmlWsStructureTable.Columns.Add(new DataColumn(StringTable.ReadText0072(), typeof(string)));
                xmlWsStructureTable.Columns.Add(new DataColumn(StringTable.ReadText0082(), typeof(string)));
                xmlWsStructureTable.PrimaryKey = new DataColumn[] { xmlWsStructureTable.Columns[StringTable.ReadText402()] };
            }
            catch (System.Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0222(), exp.Message);
            }
        }

        /// <summary>
        /// Replaces xmlGenTable with an empty report table of 24 columns: four int columns, five
        /// double columns and fifteen string columns. It is keyed on the path column and the record
        /// key column.
        /// </summary>
        private void InitItemTable()
        {
            try
            {
                xmlGenTable = new DataTable();
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText409(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText410(), typeof(int)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText411(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText412(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText413(), typeof(int)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText414(), typeof(int)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText415(), typeof(double)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText416(), typeof(double)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText417(), typeof(double)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText418(), typeof(double)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText420(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText421(), typeof(double)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText419(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText422(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText423(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText424(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText425(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText426(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText347(), typeof(int)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText0012(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText0022(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText0032(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText0162(), typeof(string)));
                xmlGenTable.Columns.Add(new DataColumn(StringTable.ReadText0042(), typeof(string)));
                // Key order matters: every Rows.Find on this table passes the path first and the
                // record key second.
                xmlGenTable.PrimaryKey = new DataColumn[] { xmlGenTable.Columns[StringTable.ReadText411()], xmlGenTable.Columns[StringTable.ReadText419()] };
            }
            catch (System.Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0212(), exp.Message);
            }
        }

        /// <summary>
        /// UpsertFileRow used for adding or updating a changed file record
        /// </summary>
        /// <param name="path">path</param>
        /// <param name="modifiedDate">modifiedDate</param>
        /// <param name="objModifiedBy">objModifiedBy</param>
        /// <param name="objectType">objectType</param>
        public void UpsertFileRow(string path, DateTime modifiedDate, string objModifiedBy, string objectType)
        {
            // Adds a changed-file row for a new path, or overwrites the date, author and type of
            // the existing one, so each path appears once. The shared resultRow field ends up
            // pointing at the row that was written.
            DataRow dataRow = null;
            try
            {
                dataRow = dtChanges.Rows.Find(new object[] { path });
                if (dataRow == null)
                {
                    resultRow = dtChanges.NewRow();
                    resultRow[StringTable.ReadText411()] = path;
                    // ToUniversalTime treats a DateTime of unspecified kind as local time before
                    // converting; the UTC text uses the format from the string table.
                    resultRow[StringTable.ReadText0072()] = modifiedDate.ToUniversalTime().ToString(StringTable.ReadUtcDateFormat());
                    resultRow[StringTable.ReadText0082()] = objModifiedBy;
                    resultRow[StringTable.ReadText420()] = objectType.ToString();
                    dtChanges.Rows.Add(resultRow);
                    // AcceptChanges marks the rows unchanged; nothing here writes the table to a
                    // database, so it only clears the row states.
                    dtChanges.AcceptChanges();
                }

                else
                {
                    resultRow = dataRow;
                    resultRow[StringTable.ReadText0072()] = modifiedDate.ToUniversalTime().ToString(StringTable.ReadUtcDateFormat());
                    resultRow[StringTable.ReadText0082()] = objModifiedBy;
                    resultRow[StringTable.ReadText420()] = objectType.ToString();
                    dtChanges.AcceptChanges();
                }
            }
            catch (System.Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0202(), exp.Message);
            }
        }

        /// <summary>
        /// FindParentItemRow used for finding the record of the parent path
        /// </summary>
        private DataRow FindParentItemRow(string path, string recordKey)
        {
            // Looks for the record's row one level up and, failing that, two levels up. The path
            // stays unchanged; only recordKey is shortened at its last separator, so a key a,
            // separator, b, separator, c tries a, separator, b and then a. When a step needs a
            // separator that is not there, Substring(0, -1) throws, the exception is logged and
            // null is returned.
            DataRow dataRow = null;
            try
            {
                int lastIndex = recordKey.LastIndexOf(StringTable.ReadPathSeparator());
                recordKey = recordKey.Substring(0, lastIndex);
                dataRow = xmlGenTable.Rows.Find(new object[] { path, recordKey });
                if (dataRow == null)
                {
                    lastIndex = recordKey.LastIndexOf(StringTable.ReadPathSeparator());
                    recordKey = recordKey.Substring(0, lastIndex);
                    dataRow = xmlGenTable.Rows.Find(new object[] { path, recordKey });
                }
            }
            catch (System.Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0192(), exp.Message);
            }
            return dataRow;
        }

        /// <summary>
        /// UpdateItemRow used for updating export sizes of an existing record
        /// </summary>
        public void UpdateItemRow(string path, string recordKey, double listExportSize, double listItemExportSize, double totalListExportSize, double totalListItemExportSize)
        {
            // Overwrites the sizes, level, timestamp and report location of the matching row, or
            // of the parent or grandparent row found by FindParentItemRow. It then adds the two
            // totals to the ancestor rows through AddSizeToParents. When no row is found, nothing
            // changes and nothing is rolled up.
            DataRow dataRow = null;
            try
            {
                dataRow = xmlGenTable.Rows.Find(new object[] { path, recordKey });
                if (dataRow == null)
                {
                    dataRow = FindParentItemRow(path, recordKey);
                }

                if (dataRow != null)
                {
                    resultRow = dataRow;
                    resultRow[StringTable.ReadText411()] = path;
                    resultRow[StringTable.ReadText410()] = exportLevel;
                    resultRow[StringTable.ReadText415()] = listExportSize;
                    resultRow[StringTable.ReadText416()] = listItemExportSize;
                    resultRow[StringTable.ReadText417()] = totalListExportSize;
                    resultRow[StringTable.ReadText418()] = totalListItemExportSize;
                    resultRow[StringTable.ReadText0162()] = recordTimestamp;
                    resultRow[StringTable.ReadText0042()] = reportLocation;
                    xmlGenTable.AcceptChanges();

                    int lastIndex = 0;
                    // The path moves to its parent only when the metadata type is not View and
                    // either the export is not view-only or views are not exported. Otherwise
                    // AddSizeToParents starts with the same path, and only the record key moves
                    // up.
                    if (!ExportSettings.ViewOptions.IsViewOnly || ExportSettings.ViewOptions.ViewOptionType == ViewOptions.ExportViewOption.DoNotExportView)
                    {
                        if (ExportSettings.Metadata.MetadataType != MetadataOptions.ExportMetadataType.View)
                        {
                            // Trailing '/' characters are trimmed, and the path is cut just after
                            // the first character of the last separator match. A path without the
                            // separator becomes the empty string, since lastIndex + 1 is 0.
                            path = path.TrimEnd('/');
                            lastIndex = path.LastIndexOf(StringTable.ReadStringAt784Len2());
                            path = path.Substring(0, lastIndex + 1);
                        }
                    }

                    // A record key without the separator throws here, after the row update has
                    // already been accepted, so the sizes are saved but not rolled up.
                    lastIndex = recordKey.LastIndexOf(StringTable.ReadPathSeparator());
                    recordKey = recordKey.Substring(0, lastIndex);
                    // Rolling up starts one level above, so the row just overwritten does not get
                    // its own totals added a second time.
                    AddSizeToParents(path, recordKey, totalListExportSize, totalListItemExportSize);
                }
            }
            catch (System.Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0182(), exp.Message);
            }
        }

        /// <summary>
        /// AddOrUpdateItemRow used for adding a new record or updating the export sizes of an existing one
        /// </summary>
        public void AddOrUpdateItemRow(string path, string recordKey, double listExportSize, double listItemExportSize, double totalListExportSize, double totalListItemExportSize)
        {
            // Inserts a report row built from the shared export state when the path and record key
            // are new; otherwise it hands the sizes to UpdateItemRow. On insert, the totals come
            // from currentListExportSize and currentItemExportSize, not from the total parameters.
            DataRow dataRow = null;
            try
            {
                dataRow = xmlGenTable.Rows.Find(new object[] { path, recordKey });
                if (dataRow == null)
                {
                    // itemCounter is raised before the row is built, so it also counts a row whose
                    // construction later throws.
                    itemCounter++;
                    itemRow = xmlGenTable.NewRow();
                    itemRow[StringTable.ReadText409()] = serialNumber;
                    itemRow[StringTable.ReadText410()] = exportLevel;
                    itemRow[StringTable.ReadText411()] = path;
                    itemRow[StringTable.ReadText412()] = fullPath;
                    itemRow[StringTable.ReadText415()] = listExportSize;
                    itemRow[StringTable.ReadText416()] = listItemExportSize;
                    itemRow[StringTable.ReadText0162()] = recordTimestamp;
                    itemRow[StringTable.ReadText0042()] = reportLocation;
                    // The record key column is filled from the recordType field, not from the
                    // recordKey parameter. A later Find with recordKey matches this row only when
                    // the two hold the same text.
                    itemRow[StringTable.ReadText419()] = recordType;
                    itemRow[StringTable.ReadText413()] = 0;
                    itemRow[StringTable.ReadText414()] = 0;
                    itemRow[StringTable.ReadText417()] = currentListExportSize;
                    itemRow[StringTable.ReadText418()] = string.IsNullOrEmpty(currentItemExportSize) ? 0d : Convert.ToDouble(currentItemExportSize);
                    itemRow[StringTable.ReadText420()] = operationStatus;
                    itemRow[StringTable.ReadText421()] = result;
                    itemRow[StringTable.ReadText422()] = currentItemExportSize;
                    // Both result columns receive the same shared result value.
                    itemRow[StringTable.ReadText423()] = result;
                    itemRow[StringTable.ReadText424()] = newVersionData;
                    itemRow[StringTable.ReadText425()] = operationType;
                    itemRow[StringTable.ReadText426()] = modifiedStatus;
                    itemRow[StringTable.ReadText347()] = reportFormat;
                    itemRow[StringTable.ReadText0012()] = reportXmlFileName;
                    itemRow[StringTable.ReadText0022()] = reportXmlFilePath;
                    // When reportFormat is not 0 or _bTransform is set, only the folder part up to
                    // the last backslash is stored, so "C:\r\a.xml" gives "C:\r". A path without a
                    // backslash makes Substring throw, and the row is not added. Otherwise the
                    // full path is stored.
                    if (!string.IsNullOrEmpty(reportXmlFilePath))
                    {
                        if (reportFormat != 0 || _bTransform)
                        {
                            itemRow[StringTable.ReadText0032()] = reportXmlFilePath.Substring(0, reportXmlFilePath.LastIndexOf('\\'));
                        }
                        else
                        {
                            itemRow[StringTable.ReadText0032()] = reportXmlFilePath;

                        }
                    }

                    xmlGenTable.Rows.Add(itemRow);
                    xmlGenTable.AcceptChanges();
                }
                else
                {
                    // Totals of exactly 1 and 1 are replaced by the current sizes: with
                    // currentListExportSize 250 and currentItemExportSize "40", the update uses
                    // 250 and 40. Any other pair is passed through unchanged.
                    if (totalListExportSize == 1d && totalListItemExportSize == 1d)
                    {
                        totalListExportSize = currentListExportSize;
                        totalListItemExportSize = string.IsNullOrEmpty(currentItemExportSize) ? 0d : Convert.ToDouble(currentItemExportSize);
                    }
                    UpdateItemRow(path, recordKey, listExportSize, listItemExportSize, totalListExportSize, totalListItemExportSize);
                }
            }
            catch (System.Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0172(), exp.Message);
            }
        }

        /// <summary>
        /// SaveItemRow used for adding a new record or adding the item counts to an existing one
        /// </summary>
        private void SaveItemRow(string path, string recordKey, int totalItems, int failedItems, double totalListExportSize, double totalListItemExportSize)
        {
            // Inserts a report row with zero sizes, zero counts and the given totals when the path
            // and record key are new. Otherwise it adds totalItems and failedItems to the stored
            // counts and refreshes the status. On insert the count arguments are not used, so
            // counts grow only through later calls for the same key.
            DataRow dataRow = null;
            DataRow newRow = null;
            // This local resultRow hides the shared field of the same name, so the method leaves
            // that field unchanged.
            DataRow resultRow = null;
            try
            {
                dataRow = xmlGenTable.Rows.Find(new object[] { path, recordKey });
                if (dataRow == null)
                {
                    itemCounter++;
                    newRow = xmlGenTable.NewRow();
                    newRow[StringTable.ReadText409()] = serialNumber;
                    newRow[StringTable.ReadText410()] = exportLevel;
                    newRow[StringTable.ReadText411()] = path;
                    newRow[StringTable.ReadText412()] = fullPath;
                    newRow[StringTable.ReadText415()] = 0;
                    newRow[StringTable.ReadText416()] = 0;
                    newRow[StringTable.ReadText413()] = 0;
                    newRow[StringTable.ReadText414()] = 0;
                    newRow[StringTable.ReadText417()] = totalListExportSize;
                    newRow[StringTable.ReadText418()] = totalListItemExportSize;
                    // Here the key column gets recordKey itself, so a later call with the same
                    // path and key finds this row.
                    newRow[StringTable.ReadText419()] = recordKey;
                    newRow[StringTable.ReadText420()] = operationStatus;
                    newRow[StringTable.ReadText421()] = result;
                    newRow[StringTable.ReadText422()] = currentItemExportSize;
                    newRow[StringTable.ReadText423()] = result;
                    newRow[StringTable.ReadText424()] = newVersionData;
                    newRow[StringTable.ReadText425()] = operationType;
                    newRow[StringTable.ReadText426()] = modifiedStatus;
                    newRow[StringTable.ReadText347()] = reportFormat;
                    newRow[StringTable.ReadText0012()] = reportXmlFileName;
                    newRow[StringTable.ReadText0022()] = reportXmlFilePath;
                    newRow[StringTable.ReadText0042()] = reportLocation;
                    if (!string.IsNullOrEmpty(reportXmlFilePath))
                    {
                        if (reportFormat != 0 || _bTransform)
                        {
                            newRow[StringTable.ReadText0032()] = reportXmlFilePath.Substring(0, reportXmlFilePath.LastIndexOf('\\'));
                        }
                        else
                        {
                            newRow[StringTable.ReadText0032()] = reportXmlFilePath;
                        }
                    }
                    // reportXmlFileName is cleared after an insert, so the next new row does not
                    // carry the same file name.
                    reportXmlFileName = "";
                    xmlGenTable.Rows.Add(newRow);
                    xmlGenTable.AcceptChanges();
                }
                else
                {
                    // Stored counts are read as objects and converted, and a null value counts as
                    // 0. Rows inserted here start at 0, so stored counts of 3 total and 1 failed,
                    // plus a call with 2 and 0, give 5 and 1.
                    object _totalItems = dataRow[StringTable.ReadText413()];
                    object _failedItems = dataRow[StringTable.ReadText414()];
                    if (_totalItems != null && _totalItems != DBNull.Value)
                    {
                        _totalItems = Convert.ToInt32(_totalItems);
                    }
                    if (_failedItems != null && _failedItems != DBNull.Value)
                    {
                        _failedItems = Convert.ToInt32(_failedItems);
                    }
                    resultRow = dataRow;
                    resultRow[StringTable.ReadText411()] = path;
                    resultRow[StringTable.ReadText413()] = totalItems + Convert.ToInt32(_totalItems);
                    resultRow[StringTable.ReadText414()] = failedItems + Convert.ToInt32(_failedItems);
                    resultRow[StringTable.ReadText426()] = modifiedStatus;
                    xmlGenTable.AcceptChanges();
                }
            }
            catch (System.Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0152(), exp.Message);
            }
        }

        /// <summary>
        /// Trims trailing '/' from the path first, so "a/b/" and "a/b" reach the same row.
        /// </summary>
        private void SaveItem(string path, string recordKey, int totalItems, int failedItems, double totalListExportSize, double totalListItemExportSize)
        {
            SaveItemRow(path.TrimEnd('/'), recordKey, totalItems, failedItems, totalListExportSize, totalListItemExportSize);
        }

        /// <summary>
        /// RemoveItemRow used for removing an existing record
        /// </summary>
        /// <param name="strPath">strPath</param>
        /// <returns></returns>
        private bool RemoveItemRow(string strPath)
        {
            // Removes the row keyed by the path and the shared recordType field. It returns true
            // only when a row was found and removed; an absent row or an exception returns false.
            bool isExist = false;
            try
            {
                DataRow dataRow = null;
                dataRow = xmlGenTable.Rows.Find(new object[] { strPath, recordType });
                if (dataRow != null)
                {
                    xmlGenTable.Rows.Remove(dataRow);
                    xmlGenTable.AcceptChanges();
                    isExist = true;
                }
            }
            catch (System.Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0142(), exp.Message);
            }
            return isExist;
        }

        /// <summary>
        /// AddSizeToParents used for adding export sizes to the record and its parents
        /// </summary>
        private void AddSizeToParents(string path, string recordKey, double totalListExportSize, double totalListItemExportSize)
        {
            // Adds the two totals to the row for the path and record key, then moves both one
            // level up and calls itself again. Every ancestor up to the first missing row gets the
            // same amounts. Each step shortens the record key by one segment, so the recursion
            // ends when a lookup finds no row, or when the key has no separator left and Substring
            // throws an exception that is logged.
            try
            {
                DataRow dataRow = null;
                DataRow resultRow = null;
                Boolean blnSet = false;
                dataRow = xmlGenTable.Rows.Find(new object[] { path, recordKey });
                if (dataRow != null)
                {
                    object _listExportSize = dataRow[StringTable.ReadText417()];
                    object _listItemExportSize = dataRow[StringTable.ReadText418()];
                    if (_listExportSize != null && _listExportSize != DBNull.Value)
                    {
                        _listExportSize = Convert.ToDouble(_listExportSize);
                    }
                    if (_listItemExportSize != null && _listItemExportSize != DBNull.Value)
                    {
                        _listItemExportSize = Convert.ToDouble(_listItemExportSize);
                    }
                    resultRow = dataRow;
                    resultRow[StringTable.ReadText411()] = path;
                    resultRow[StringTable.ReadText410()] = exportLevel;
                    // Amounts add to what is stored: a stored total of 100 plus an added 20
                    // becomes 120, and the same 20 is then added at each higher level.
                    resultRow[StringTable.ReadText417()] = totalListExportSize + Convert.ToDouble(_listExportSize);
                    resultRow[StringTable.ReadText418()] = totalListItemExportSize + Convert.ToDouble(_listItemExportSize);
                    xmlGenTable.AcceptChanges();
                    blnSet = true;
                }
                // blnSet is true only when a row was updated, so a gap in the chain stops the
                // roll-up and rows above the gap keep their old totals.
                if (blnSet)
                {
                    blnSet = false;
                    // The parent path is formed as in UpdateItemRow: trailing '/' removed, cut
                    // just after the last separator match, and empty when there is none.
                    path = path.TrimEnd('/');
                    int lastIndex = path.LastIndexOf(StringTable.ReadStringAt784Len2());
                    path = path.Substring(0, lastIndex + 1);
                    lastIndex = recordKey.LastIndexOf(StringTable.ReadPathSeparator());
                    recordKey = recordKey.Substring(0, lastIndex);
                    AddSizeToParents(path, recordKey, totalListExportSize, totalListItemExportSize);
                }
            }
            catch (System.Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0132(), exp.Message);
            }
        }

        /// <summary>
        /// LoadFileTable used for reading the changed files list
        /// </summary>
        /// <param name="fileName">fileName</param>
        /// <returns></returns>
        private bool LoadFileTable(string fileName)
        {
            // Returns false only when the file does not exist. Otherwise it reads the file through
            // OleDb into dtChanges and returns true even when reading fails, in which case the
            // error is only logged.
            if (!FileSystemHelpers.FileHelper.Exists(fileName))
            {
                return false;
            }

            string connectionstring = StringTable.ReadText0102();

            // The connection points at xmlfldrPath, not at the folder in fileName, and the query
            // names only the file.
            string connectionString = StringTable.ReadText0112() + xmlfldrPath + StringTable.ReadText172() + connectionstring;
            OleDbDataAdapter oleadp = null;
            // Only the part after the last separator is kept. A name without the separator is used
            // whole, because LastIndexOf returns -1 and the start index becomes 0.
            string strAddedUpdatedLogFile = fileName.Substring(fileName.LastIndexOf(StringTable.ReadPathSeparator()) + 1);
            try
            {
                oleadp = new OleDbDataAdapter(string.Format(StringTable.ReadStringAt5228Len38(), strAddedUpdatedLogFile), connectionString);
                // Because dtChanges has a primary key, DbDataAdapter.Fill merges an incoming row
                // into an existing row with the same key instead of adding a duplicate.
                oleadp.Fill(dtChanges);
                dtChanges.AcceptChanges();
            }
            catch (Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0122(), exp.Message);
            }
            finally
            {
                // The adapter is disposed whether or not Fill succeeded.
                if (oleadp != null)
                {
                    oleadp.Dispose();
                    oleadp = null;
                }
            }
            return true;
        }

        /// <summary>
        /// LoadFolderTable used for reading the folder structure file.
        /// </summary>
        /// <param name="fileName">fileName</param>
        /// <returns></returns>
        private bool LoadFolderTable(string fileName)
        {
            // Same steps as LoadFileTable, but the rows go into xmlWsStructureTable, keyed on its
            // first column. It returns true once the file exists, even if reading fails.
            if (!FileSystemHelpers.FileHelper.Exists(fileName))
            {
                return false;
            }

            string connectionstring = StringTable.ReadText0102();

            string connectionString = StringTable.ReadText0112() + xmlfldrPath + StringTable.ReadText172() + connectionstring;
            OleDbDataAdapter oleadp = null;
            string strStructureFile = fileName.Substring(fileName.LastIndexOf(StringTable.ReadPathSeparator()) + 1);
            try
            {
                oleadp = new OleDbDataAdapter(string.Format(StringTable.ReadStringAt5228Len38(), strStructureFile), connectionString);
                oleadp.Fill(xmlWsStructureTable);
                xmlWsStructureTable.AcceptChanges();
            }
            catch (Exception exp)
            {
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0122(), exp.Message);
            }
            finally
            {
                if (oleadp != null)
                {
                    oleadp.Dispose();
                    oleadp = null;
                }
            }
            return true;
        }

        /// <summary>
        /// ExportFileList used for generating changed files list
        /// </summary>
        /// <param name="xmlFolderPath">xmlFolderPath</param>
        /// <param name="fileName">fileName</param>
        public void ExportFileList(string xmlFolderPath, string fileName)
        {
            // Writes dtChanges as delimited text: a header line of the four column names, then one
            // line per row in table order. Nothing is written unless ListExportMode equals one of
            // three table texts.
            ExportHostModel.ExportClient exportClient = null;
            try
            {
                if (ListExportMode != StringTable.ReadStringAt2820Len8() && ListExportMode != StringTable.ReadStringAt2470Len8() && ListExportMode != StringTable.ReadStringAt758Len8())
                    return;

                // The folder is created when missing, but the file goes to fileName as given,
                // which need not lie inside xmlFolderPath.
                if (!Directory.Exists(xmlFolderPath))
                    Directory.CreateDirectory(xmlFolderPath);

                exportClient = new ExportHostModel.ExportClient();
                // The separator comes from the export client; an empty result falls back to a
                // separator from the string table.
                string strDelimiter = exportClient.GetListSeparator();
                if (strDelimiter == string.Empty)
                    strDelimiter = StringTable.ReadStringAt2160Len2();

                // Create truncates an existing file. Writing starts at offset zero.
                using (System.IO.FileStream fs = new System.IO.FileStream(fileName, System.IO.FileMode.Create))
                {
                    // Encoding.Unicode writes UTF-16 little-endian, and StreamWriter starts the
                    // new file with its byte order mark.
                    using (System.IO.StreamWriter sw = new System.IO.StreamWriter(fs, System.Text.Encoding.Unicode))
                    {
                        // The format string gets seven arguments: the four names with the
                        // delimiter between each pair.
                        sw.WriteLine(string.Format(StringTable.ReadText0062(), new object[] { StringTable.ReadText411(), strDelimiter, StringTable.ReadText0072(), strDelimiter, StringTable.ReadText0082(), strDelimiter, StringTable.ReadText420() }));

                        foreach (DataRow drow in dtChanges.Rows)
                        {
                            // Each value is written with ToString, so a DBNull field becomes an
                            // empty string and the UTC date text is written as stored.
                            sw.WriteLine(string.Format(StringTable.ReadText0062(), new object[] { drow[StringTable.ReadText411()].ToString(), strDelimiter, drow[StringTable.ReadText0072()].ToString(), strDelimiter, drow[StringTable.ReadText0082()].ToString(), strDelimiter, drow[StringTable.ReadText420()].ToString() }));
                        }
                        sw.Flush();
                        sw.Close();
                    }
                    fs.Close();
                }
            }
            catch (Exception exp)
            {
                // Errors are only logged, and the file keeps whatever lines were written before
                // the failure.
                LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0092(), exp.Message);
            }

        }
        #endregion
        #endregion
    }
}
