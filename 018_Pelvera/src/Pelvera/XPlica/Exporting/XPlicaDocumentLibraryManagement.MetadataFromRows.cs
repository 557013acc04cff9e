/*
 * Copies metadata onto SharePoint files, folders and list items during an import. Each
 * AddMetadataFromRow overload walks the target columns in the column mapping and reads each value
 * from a migration-table DataRow. It strips managed-metadata identifiers or repairs the value,
 * then hands it to the matching AddMetadataValue overload. That overload routes user, lookup,
 * hyperlink and other column types to their own conversions and stores the result on the remote
 * object. AddSourceMetadata does the same for columns carried over from a SharePoint source and
 * also grows the mapping's choice lists. Each entry point changes a list-wide date setting for its
 * duration and sets it back in a finally block.
 */
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Windows.Forms;

using XPC = Pelvera.XPlica.Exporting.Constants;
using XPMetadata = Pelvera.XPlica.Metadata;

using Pelvera.XPlica;
using Pelvera.XPlica.Data;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Util;
using Pelvera.XPlica.Logs;
using Pelvera.XPlica.Utilities;
using Pelvera.XPlica.Windows;
using Pelvera.XPlica.Windows.Exporting;

using SP = Pelvera.SharePoint.Remoting;

using XPFormUtilityHandler = Pelvera.XPlica.Windows.Utilities.FormUtilityHandler;

namespace Pelvera.XPlica.Exporting
{
    public partial class XPlicaDocumentLibraryManagement : XPlicaItemLibraryManagement, IObject
    {
        /// <summary>
        /// Returns the accumulated per-column detail text for a file, or an empty string when no
        /// column produced text or the loop itself threw. hasErrors starts false and is raised only
        /// through SaveLoggingDetails. Source path, file name, folder path, version, created and
        /// modified columns are never written from the row by this overload.
        /// </summary>
        private string AddMetadataFromRow(SP.SPFile spFile, DataRow metadataRow, out bool hasErrors)
        {
            StringBuilder details = new StringBuilder();
            hasErrors = false;

            try
            {
                // Row date values are read as local time while this row is applied. The finally
                // block sets the kind back to UTC, and it runs even on the return inside the try.
                this.RemoteSPList.DateTimeMetadataValueKind = DateTimeKind.Local;

                // Each key is a target SharePoint column, and its value in
                // AssociatedColumnCollection is the DataColumn of the row to read from.
                foreach (SP.SPField spColumn in this._columnMapping.AssociatedColumnCollection.Keys)
                {
                    DataColumn dccColumn = this._columnMapping.AssociatedColumnCollection[spColumn];

                    // A failure on one column is logged and the loop continues, so one bad value
                    // does not stop the remaining columns.
                    try
                    {
                        // Display names are compared case-insensitively with the invariant
                        // culture. A null key is skipped before any name is read.
                        if (spColumn == null
                            || String.Compare(Constants.XPC.SOURCE_PATH_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.FILE_NAME_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.FOLDER_PATH_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.VERSION_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.CREATED_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.MODIFIED_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0)
                        {
                            continue;
                        }

                        string s = String.Empty;
                        string tagColumns = String.Empty;
                        // An empty cell arrives as DBNull, whose ToString is an empty string, so
                        // it flows on as "".
                        string strValue = metadataRow[dccColumn].ToString();

                        //Identifier for managed metadata columns
                        if (String.Equals(spColumn.Type, ColumnTypes.Taxonomy, StringComparison.InvariantCultureIgnoreCase) || String.Equals(spColumn.Type, ColumnTypes.Enterprise_Tags, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Taxonomy and enterprise keyword columns go through
                            // RemoveGuidFromManagedMetadataPath, which may also fill tagColumns
                            // with extra text that is appended to the details below. Every other
                            // type is normalized by RepairValue instead.
                            strValue = RemoveGuidFromManagedMetadataPath(strValue, spColumn, ref tagColumns);
                        }
                        else
                        {
                            strValue = spColumn.RepairValue(strValue);
                        }

                        // LookUp as the source makes hyperlink columns be parsed rather than
                        // stored as given. s receives the converted value used for logging.
                        string metadataDetails = this.AddMetadataValue(spFile, spColumn, strValue, out s, AssignMetadataFrom.LookUp);
                        metadataDetails = ConcateCompiledValue(metadataDetails, tagColumns);

                        // SaveLoggingDetails appends this column's entry to details and can set
                        // hasErrors.
                        SaveLoggingDetails(spColumn, strValue, s, metadataDetails, details, ref hasErrors);
                    }
                    catch (Exception objException)
                    {
                        ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceImport, Resources.AddMetadataColumnErrorLog, objException.Message);
                    }
                }

                // A StringBuilder with no entries yields an empty string rather than a blank line.
                return details.Length == 0 ? String.Empty : details.ToString();
            }
            catch (Exception objException)
            {
                ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceImport, Resources.AddMetadataErrorLog, objException.Message);
            }
            finally
            {
                this.RemoteSPList.DateTimeMetadataValueKind = DateTimeKind.Utc;
            }

            return String.Empty;
        }

        /// <summary>
        /// Same flow as the file overload, but only source path, file name and folder path are
        /// skipped, so version, created and modified are written from the row for list items.
        /// _hasUserColumns is cleared first; the list-item AddMetadataValue raises it when it meets
        /// a user column, and UpdateMetadata and UpdateListItem read it later to choose their save
        /// path.
        /// </summary>
        private string AddMetadataFromRow(SP.SPListItem spListItem, DataRow metadataRow, out bool hasErrors)
        {
            StringBuilder details = new StringBuilder();
            hasErrors = false;

            try
            {
                this.RemoteSPList.DateTimeMetadataValueKind = DateTimeKind.Local;
                // Must be reset per row, otherwise a user column from a previous item would still
                // steer this item's update path.
                _hasUserColumns = false;

                foreach (SP.SPField spColumn in this._columnMapping.AssociatedColumnCollection.Keys)
                {
                    try
                    {
                        DataColumn dccColumn = this._columnMapping.AssociatedColumnCollection[spColumn];

                        if (spColumn == null
                            || String.Compare(Constants.XPC.SOURCE_PATH_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.FILE_NAME_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.FOLDER_PATH_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0)
                        {
                            continue;
                        }

                        string strValue = metadataRow[dccColumn].ToString();
                        string s = String.Empty;
                        string tagColumns = String.Empty;

                        //Identifier for managed metadata columns
                        if (String.Equals(spColumn.Type, ColumnTypes.Taxonomy, StringComparison.InvariantCultureIgnoreCase) || String.Equals(spColumn.Type, ColumnTypes.Enterprise_Tags, StringComparison.InvariantCultureIgnoreCase))
                        {
                            strValue = RemoveGuidFromManagedMetadataPath(strValue, spColumn, ref tagColumns);
                        }
                        else
                        {
                            strValue = spColumn.RepairValue(strValue);
                        }

                        //Add Metadata column and store information for logging
                        string metadataDetails = this.AddMetadataValue(spListItem, spColumn, strValue, out s, AssignMetadataFrom.LookUp);
                        metadataDetails = ConcateCompiledValue(metadataDetails, tagColumns);

                        SaveLoggingDetails(spColumn, strValue, s, metadataDetails, details, ref hasErrors);
                    }
                    catch (Exception objException)
                    {
                        ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceImport, Resources.AddMetadataColumnErrorLog, objException.Message);
                    }
                }

                return details.Length == 0 ? String.Empty : details.ToString();
            }
            catch (Exception objException)
            {
                ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceImport, Resources.AddMetadataErrorLog, objException.Message);
            }
            finally
            {
                this.RemoteSPList.DateTimeMetadataValueKind = DateTimeKind.Utc;
            }

            return String.Empty;
        }

        /// <summary>
        /// Folder variant that additionally skips created, created-by, modified and modified-by
        /// columns. Unlike the other two overloads, it computes the detail text itself through
        /// GetCompiledValue. It then stores the text returned by AddMetadataValue into tagColumns,
        /// so any tag text from the managed-metadata step is replaced rather than appended.
        /// </summary>
        private string AddMetadataFromRow(SP.SPFolder spFolder, DataRow metadataRow, out bool hasErrors)
        {
            StringBuilder details = new StringBuilder();
            hasErrors = false;

            try
            {
                this.RemoteSPList.DateTimeMetadataValueKind = DateTimeKind.Local;

                foreach (SP.SPField spColumn in this._columnMapping.AssociatedColumnCollection.Keys)
                {
                    try
                    {
                        DataColumn dccColumn = this._columnMapping.AssociatedColumnCollection[spColumn];

                        if (spColumn == null
                            || String.Compare(Constants.XPC.SOURCE_PATH_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.FILE_NAME_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.FOLDER_PATH_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.CREATED_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.CREATED_BY_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.MODIFIED_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0
                            || String.Compare(Constants.XPC.MODIFIED_BY_COLUMN, spColumn.DisplayName, true, CultureInfo.InvariantCulture) == 0)
                        {
                            continue;
                        }

                        string strValue = metadataRow[dccColumn].ToString();
                        string s = String.Empty;
                        string metadataValue = String.Empty;
                        string tagColumns = String.Empty;

                        //Identifier for managed metadata columns
                        if (String.Equals(spColumn.Type, ColumnTypes.Taxonomy, StringComparison.InvariantCultureIgnoreCase) || String.Equals(spColumn.Type, ColumnTypes.Enterprise_Tags, StringComparison.InvariantCultureIgnoreCase))
                        {
                            strValue = RemoveGuidFromManagedMetadataPath(strValue, spColumn, ref tagColumns);
                        }
                        else
                        {
                            strValue = spColumn.RepairValue(strValue);
                        }

                        // metadataValue is only a scratch target for GetCompiledValue here. s is
                        // overwritten by the out argument of the next call before it is logged.
                        string metadataDetails = spColumn.GetCompiledValue(strValue, ref s, ref metadataValue);
                        tagColumns = this.AddMetadataValue(spFolder, spColumn, strValue, out s, AssignMetadataFrom.LookUp);
                        metadataDetails = ConcateCompiledValue(metadataDetails, tagColumns);

                        SaveLoggingDetails(spColumn, strValue, s, metadataDetails, details, ref hasErrors);
                    }
                    catch (Exception objException)
                    {
                        ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceImport, Resources.AddFolderMetadataColumnErrorLog, objException.Message);
                    }
                }

                return details.Length == 0 ? String.Empty : details.ToString();
            }
            catch (Exception objException)
            {
                ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceImport, Resources.AddFolderMetadataErrorLog, objException.Message);
            }
            finally
            {
                this.RemoteSPList.DateTimeMetadataValueKind = DateTimeKind.Utc;
            }

            return String.Empty;
        }

        /// <summary>
        /// Dispatches on the exact runtime type, because GetType is compared for equality, so an
        /// instance of any other type assigns nothing. SharePoint is used as the source, which
        /// stores hyperlink values unparsed. compiledValue stays null when no type matches or when
        /// remoteObject is null, since the resulting exception is caught and logged.
        /// </summary>
        private void AssignMetadataValue(SP.RequestManagement.IRemoteObject remoteObject, SP.SPField spColumn, string strValue, out string compiledValue)
        {
            compiledValue = null;
            AssignMetadataFrom assignFrom = AssignMetadataFrom.SharePoint;

            try
            {
                if (typeof(SP.SPFile).Equals(remoteObject.GetType()))
                {
                    SP.SPFile spFile = remoteObject as SP.SPFile;
                    this.AddMetadataValue(spFile, spColumn, strValue, out compiledValue, assignFrom);
                }
                else if (typeof(SP.SPFolder).Equals(remoteObject.GetType()))
                {
                    SP.SPFolder spFolder = remoteObject as SP.SPFolder;
                    this.AddMetadataValue(spFolder, spColumn, strValue, out compiledValue, assignFrom);
                }
                else if (typeof(SP.SPListItem).Equals(remoteObject.GetType()))
                {
                    SP.SPListItem spListItem = remoteObject as SP.SPListItem;
                    this.AddMetadataValue(spListItem, spColumn, strValue, out compiledValue, assignFrom);
                }
            }
            catch (Exception objException)
            {
                ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceMetadata, Resources.AssignMetadataErrorLog, objException.Message);
            }
        }

        /// <summary>
        /// Returns the detail text, meaning conversion warnings or an exception message, while
        /// compiledValue receives the converted value. User and lookup columns are delegated
        /// entirely to AddUserValue and AddLookupValue. Every other type ends by storing
        /// metadataValue, the typed form, on the file under the column's internal name.
        /// </summary>
        private string AddMetadataValue(SP.SPFile spFile, SP.SPField spColumn, string strValue, out string compiledValue, AssignMetadataFrom assignFrom)
        {
            string metadataValue = String.Empty;
            string metadataDetails = String.Empty;
            compiledValue = String.Empty;

            try
            {
                if (spColumn.Type == ColumnTypes.User)
                {
                    metadataDetails = AddUserValue(spFile, spColumn, strValue, out compiledValue);
                }
                else if (spColumn.Type == ColumnTypes.Lookup || spColumn.Type == ColumnTypes.LookupMulti)
                {
                    metadataDetails = AddLookupValue(spFile, spColumn, strValue, out compiledValue);
                }
                else
                {
                    if (spColumn.Type == ColumnTypes.Url)
                    {
                        if (assignFrom == AssignMetadataFrom.SharePoint)
                        {
                            // A value copied from SharePoint is already in stored form, so it is
                            // used as is.
                            compiledValue = strValue;
                        }
                        else
                        {
                            // Parse warnings get DETAILS_SEPARATOR appended so that text added
                            // after them stays separate.
                            metadataDetails = ParseHyperlinkValue(strValue, out compiledValue);
                            if (!String.IsNullOrEmpty(metadataDetails))
                            {
                                metadataDetails += Constants.XPC.DETAILS_SEPARATOR;
                            }
                        }
                        // Hyperlinks are stored as a string-typed value by prefixing
                        // STRING_VALUE_PREFIX to the compiled text.
                        metadataValue = Constants.XPC.STRING_VALUE_PREFIX + compiledValue;
                    }
                    else
                    {
                        bool isDefaultValue = false;

                        // Fallback order for an empty value in a column that is required, either
                        // on the field or in the target content type's RequiredColumns: first the
                        // profile default in _requiredColumnDefaults, then the field's
                        // DefaultValue. If both leave it empty, the gap is logged and the empty
                        // value is still written. Only the profile default sets isDefaultValue, so
                        // only that default is reformatted below.
                        if (strValue == String.Empty)
                        {
                            if (spColumn.Required || (_targetContentType != null && _targetContentType.RequiredColumns.Contains(spColumn.InternalName)))
                            {
                                if (_requiredColumnDefaults != null && _requiredColumnDefaults.ContainsKey(spColumn.InternalName))
                                {
                                    isDefaultValue = true;
                                    strValue = _requiredColumnDefaults[spColumn.InternalName];
                                }
                                else if (spColumn.DefaultValue != String.Empty)
                                {
                                    strValue = spColumn.DefaultValue;
                                }

                                if (String.IsNullOrEmpty(strValue))
                                {
                                    ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceRequiredColumns, Resources.RequiredColumnLogFormat, new object[] { Resources.RequiredColumnEmpty, spFile.AbsoluteUrl, spColumn.DisplayName });
                                }
                            }
                        }

                        if (isDefaultValue)
                        {
                            try
                            {
                                string columnType = spColumn.Type;

                                // Profile defaults for date, date-time and time columns are
                                // rewritten into the list's regional format. The NULL_VALUE token,
                                // matched case-insensitively, turns into an empty value. If
                                // conversion fails, the failure is logged and strValue keeps
                                // whatever it held when the exception was thrown.
                                if (columnType != null && (columnType == ColumnTypes.DateTime || columnType == ColumnTypes.Date || columnType == ColumnTypes.Time))
                                {
                                    if (strValue != String.Empty)
                                    {
                                        if (strValue.Equals(Constants.XPC.NULL_VALUE, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            strValue = String.Empty;
                                        }
                                        else
                                        {
                                            DateTime dateValue = SP.RequestManagement.RpcRequestManager.GetDateObject(strValue);
                                            // Passing false for useUserOverride takes the
                                            // culture's stock formats rather than the local
                                            // machine user's customized settings.
                                            CultureInfo culture = new CultureInfo(spFile.ContainingList.Locale, false);
                                            strValue = dateValue.ToString(culture.DateTimeFormat);
                                        }
                                    }
                                }
                            }
                            catch (Exception objException)
                            {
                                ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceRequiredColumns, Resources.RequiredColumnLogFormat, new object[] { Resources.DefaultDateConversionFailed, objException.Message, strValue });
                            }
                        }

                        // GetCompiledValue fills both compiledValue and metadataValue through ref
                        // and returns its warning text.
                        metadataDetails = spColumn.GetCompiledValue(strValue, ref compiledValue, ref metadataValue);
                    }

                    spFile.SetMetadataValue(spColumn.InternalName, metadataValue);
                }
            }
            catch (Exception objException)
            {
                // The exception message becomes the returned detail text, so the failure shows up
                // in the item's metadata log as well as the application log.
                metadataDetails = objException.Message;
                ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceMetadata, Resources.AddFileMetadataErrorLog, objException.Message);
            }

            return metadataDetails;
        }

        /// <summary>
        /// Same routing as the file overload, but without required-column defaults. When the list's
        /// BaseType is 1 the typed metadataValue is stored; for any other base type the plain
        /// compiledValue is stored.
        /// </summary>
        private string AddMetadataValue(SP.SPFolder spFolder, SP.SPField spColumn, string strValue, out string compiledValue, AssignMetadataFrom assignFrom)
        {
            string metadataValue = String.Empty;
            string metadataDetails = String.Empty;
            compiledValue = String.Empty;

            try
            {
                if (spColumn.Type == ColumnTypes.User)
                {
                    metadataDetails = AddUserValue(spFolder, spColumn, strValue, out compiledValue);
                }
                else if (spColumn.Type == ColumnTypes.Lookup || spColumn.Type == ColumnTypes.LookupMulti)
                {
                    metadataDetails = AddLookupValue(spFolder, spColumn, strValue, out compiledValue);
                }
                else
                {
                    if (spColumn.Type == ColumnTypes.Url)
                    {
                        if (assignFrom == AssignMetadataFrom.SharePoint)
                        {
                            compiledValue = strValue;
                        }
                        else
                        {
                            metadataDetails = ParseHyperlinkValue(strValue, out compiledValue);
                            if (!String.IsNullOrEmpty(metadataDetails))
                            {
                                metadataDetails += Constants.XPC.DETAILS_SEPARATOR;
                            }
                        }
                        metadataValue = Constants.XPC.STRING_VALUE_PREFIX + compiledValue;
                    }
                    else
                    {
                        metadataDetails = spColumn.GetCompiledValue(strValue, ref compiledValue, ref metadataValue);
                    }

                    if (this.RemoteSPList.BaseType == 1)
                    {
                        spFolder.SetMetadataValue(spColumn.InternalName, metadataValue);
                    }
                    else
                    {
                        spFolder.SetMetadataValue(spColumn.InternalName, compiledValue);
                    }
                }
            }
            catch (Exception objException)
            {
                metadataDetails = objException.Message;
                ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceMetadata, Resources.AddFolderMetadataValueErrorLog, objException.Message);
            }

            return metadataDetails;
        }

        /// <summary>
        /// List-item variant. It records _hasUserColumns for the later save, treats empty DateTime
        /// values as "leave unchanged", hides details for sealed or hidden columns, and never
        /// writes computed columns. It also renames the item through the file leaf column when the
        /// web has no request executor handle.
        /// </summary>
        private string AddMetadataValue(SP.SPListItem spListItem, SP.SPField spColumn, string strValue, out string compiledValue, AssignMetadataFrom assignFrom)
        {
            string metadataValue = String.Empty;
            string metadataDetails = String.Empty;
            bool canSetValue = true;
            compiledValue = String.Empty;

            try
            {
                if (spColumn.Type == ColumnTypes.User)
                {
                    _hasUserColumns = true;
                    metadataDetails = AddUserValue(spListItem, spColumn, strValue, out compiledValue);
                }
                else if (spColumn.Type == ColumnTypes.Lookup || spColumn.Type == ColumnTypes.LookupMulti)
                {
                    metadataDetails = AddLookupValue(spListItem, spColumn, strValue, out compiledValue);
                }
                else
                {
                    if (spColumn.Type == ColumnTypes.Url)
                    {
                        if (assignFrom == AssignMetadataFrom.SharePoint)
                        {
                            compiledValue = strValue;
                        }
                        else
                        {
                            metadataDetails = ParseHyperlinkValue(strValue, out compiledValue);
                            if (!String.IsNullOrEmpty(metadataDetails))
                            {
                                metadataDetails += Constants.XPC.DETAILS_SEPARATOR;
                            }
                        }
                        metadataValue = Constants.XPC.STRING_VALUE_PREFIX + compiledValue;
                    }
                    else if (spColumn.Type == ColumnTypes.DateTime)
                    {
                        if (!String.IsNullOrEmpty(strValue))
                        {
                            // Any text after the last DATE_TIME_SUFFIX_SEPARATOR is cut off and
                            // surrounding spaces are trimmed before conversion, so a value ending
                            // in a suffix or a space still parses.
                            if (strValue.Contains(Constants.XPC.DATE_TIME_SUFFIX_SEPARATOR) || strValue.EndsWith(Constants.XPC.SPACE))
                            {
                                if (strValue.Contains(Constants.XPC.DATE_TIME_SUFFIX_SEPARATOR))
                                {
                                    strValue = strValue.Substring(0, strValue.LastIndexOf(Constants.XPC.DATE_TIME_SUFFIX_SEPARATOR));
                                }
                                strValue = strValue.Trim();
                            }
                            metadataDetails = spColumn.GetCompiledValue(strValue, ref compiledValue, ref metadataValue);
                        }
                        else
                        {
                            // An empty date writes nothing, so the item keeps its current value
                            // instead of being cleared.
                            canSetValue = false;
                        }
                    }
                    else
                    {
                        metadataDetails = spColumn.GetCompiledValue(strValue, ref compiledValue, ref metadataValue);
                    }

                    // Only the details are dropped; the value of a sealed or hidden column is
                    // still written below.
                    if (spColumn.Sealed || spColumn.Hidden)
                    {
                        metadataDetails = String.Empty;
                    }

                    // The field object itself and compiledValue are passed here, unlike the file
                    // and folder overloads, which pass the internal name.
                    if (canSetValue && !String.Equals(spColumn.Type, ColumnTypes.Computed, StringComparison.InvariantCultureIgnoreCase))
                    {
                        spListItem.SetMetadataValue(spColumn, compiledValue);
                    }

                    // _newItemName records the base name set here, and UpdateListItem later sends
                    // it as the RPC rename target.
                    if (!spColumn.ParentWeb.IsRequestExecutorHandleAvailable && spColumn.InternalName == Constants.XPC.FILE_LEAF_REF)
                    {
                        spListItem.SetMetadataValue(Constants.XPC.BASE_NAME, _importItemName);
                        _newItemName = _importItemName;
                    }
                }
            }
            catch (Exception objException)
            {
                metadataDetails = objException.Message;
                ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceMetadata, Resources.AddItemMetadataErrorLog, objException.Message);
            }

            return metadataDetails;
        }

        /// <summary>
        /// Copies values from a SharePoint source item when the profile's ExportSharePointColumns
        /// option is on; otherwise it returns an empty string. The date mask follows the web's
        /// locale while copying. The finally block then sets the mask and the user value type from
        /// the profile's lookup settings on every exit. Only column types that match the recorded
        /// source type are copied.
        /// </summary>
        private string AddSourceMetadata(SP.SPFile spFile, ref bool hasErrors)
        {
            StringBuilder details = new StringBuilder();

            try
            {
                if (this.ImportProfile.Metadata.ExportSharePointColumns)
                {
                    //Change Culture
                    CultureInfo culture = new CultureInfo(this.RemoteWeb.Locale, false);

                    // For example, the en-US culture gives "M/d/yyyy" plus a space plus "h:mm:ss
                    // tt".
                    this.RemoteSPList.DateTimeMask = culture.DateTimeFormat.ShortDatePattern + Constants.XPC.SPACE + culture.DateTimeFormat.LongTimePattern;

                    foreach (SP.SPField spColumn in this._columnMapping.SourceColumnCollection.Keys)
                    {
                        SourceColumnValue sourceValue = this._columnMapping.SourceColumnCollection[spColumn];

                        // A column whose internal name is missing from _sourceColumnValues throws
                        // inside IsMatchingColumnType. There is no per-column catch, so the outer
                        // catch logs it and the remaining columns are not copied.
                        if ((spColumn != null) && this.IsMatchingColumnType(sourceValue, spColumn))
                        {
                            // The mapping entry only decides eligibility; the value actually
                            // written is the current item's entry, keyed by internal name.
                            sourceValue = _sourceColumnValues[spColumn.InternalName];

                            string s = String.Empty;
                            string strValue = String.Empty;
                            string metadataDetails = String.Empty;
                            string tagColumns = String.Empty;

                            // A null source value stays empty. Here RepairValue runs before the
                            // managed-metadata step, whereas the row path runs one or the other.
                            if (sourceValue.Value != null)
                            {
                                strValue = spColumn.RepairValue(sourceValue.Value.ToString());
                            }

                            //Identifier for managed metadata columns
                            if (String.Equals(spColumn.Type, ColumnTypes.Taxonomy, StringComparison.InvariantCultureIgnoreCase) || String.Equals(spColumn.Type, ColumnTypes.Enterprise_Tags, StringComparison.InvariantCultureIgnoreCase))
                            {
                                strValue = RemoveGuidFromManagedMetadataPath(strValue, spColumn, ref tagColumns);
                            }

                            // The content type column is overridden with the target content type's
                            // name whenever a target is set, whatever the source held.
                            if (String.Equals(spColumn.DisplayName, Constants.XPC.CONTENT_TYPE_COLUMN, StringComparison.InvariantCultureIgnoreCase) && _targetContentType != null)
                            {
                                strValue = _targetContentType.Name;
                            }

                            //Add Metadata column and store information for logging
                            metadataDetails = this.AddMetadataValue(spFile, spColumn, strValue, out s, AssignMetadataFrom.SharePoint);
                            metadataDetails = ConcateCompiledValue(metadataDetails, tagColumns);

                            try
                            {
                                // New choice values are added to the StringCollection held in
                                // _columnMapping, so they persist for later items. Quoted text is
                                // split by SplitQuotedValues and anything else on
                                // MULTI_VALUE_SEPARATOR. Each value is trimmed, blanks are
                                // ignored, and values already present according to ContainsChoice
                                // are skipped.
                                if (spColumn.Type == ColumnTypes.Choice || spColumn.Type == ColumnTypes.MultiChoice)
                                {
                                    if (this._columnMapping.ChoiceColumnValues.ContainsKey(spColumn))
                                    {
                                        StringCollection choices = this._columnMapping.ChoiceColumnValues[spColumn];
                                        string[] values = null;

                                        if (strValue.StartsWith(Constants.XPC.QUOTE) && strValue.EndsWith(Constants.XPC.QUOTE))
                                        {
                                            values = MultiValueParser.SplitQuotedValues(strValue);
                                        }
                                        else
                                        {
                                            values = strValue.Split(new string[] { Constants.XPC.MULTI_VALUE_SEPARATOR }, StringSplitOptions.RemoveEmptyEntries);
                                        }

                                        foreach (string value in values)
                                        {
                                            if (!String.IsNullOrEmpty(value.Trim()) && !ContainsChoice(choices, value))
                                            {
                                                choices.Add(value.Trim());
                                            }
                                        }
                                    }
                                }
                            }
                            catch (Exception objException)
                            {
                                ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceImport, Resources.ChoiceValuesErrorLog, objException.Message);
                            }

                            if (metadataDetails != String.Empty)
                            {
                                // An empty line goes before every entry after the first, so
                                // entries in the log are separated by a blank line.
                                if (details.Length != 0)
                                {
                                    details.AppendLine();
                                }
                                details.AppendLine(metadataDetails);
                            }
                        }
                    }
                }

                return details.Length == 0 ? String.Empty : details.ToString();
            }
            catch (Exception objException)
            {
                ApplicationLogger.GetInstance().WriteToLog(Resources.LogSourceImport, Resources.AddSourceMetadataErrorLog, objException.Message);
            }
            finally
            {
                this.RemoteSPList.DateTimeMask = this.ImportProfile.Lookup.DateFormat + Constants.XPC.SPACE + this.ImportProfile.Lookup.TimeFormat;
                this.RemoteSPList.UserValueType = this.ImportProfile.Lookup.MetadataUserIDQueryType;
            }

            return String.Empty;
        }

        /// <summary>
        /// Compares case-insensitively the field type recorded for the column's internal name with
        /// the field type in the mapping's SourceColumnValue. It throws if the internal name is not
        /// in _sourceColumnValues.
        /// </summary>
        private bool IsMatchingColumnType(SourceColumnValue sourceValue, SP.SPField spColumn)
        {
            return String.Equals(_sourceColumnValues[spColumn.InternalName].FieldType, sourceValue.FieldType, StringComparison.InvariantCultureIgnoreCase);
        }
    }
}
