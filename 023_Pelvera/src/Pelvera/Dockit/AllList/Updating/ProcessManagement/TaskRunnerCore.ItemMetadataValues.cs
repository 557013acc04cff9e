/*
 * Copies mapped metadata values onto a destination list item and then commits that item.
 * SetMetadataValues and SetSpecificValues walk the file or folder columns of the list cache. They
 * skip structural fields, fields already handled and reference fields that must stay untouched,
 * then find a value for each remaining column and pass it to SetMetadataValue. SetMetadataValue
 * converts the value by field type and writes it, and PerformMandantoryFieldCheck gathers the
 * error text. Each pass first clears _doesItemContainsBDCField, and SetMetadataValue sets it
 * again, so the values must be set before UpdateMetadataValues reads the flag to choose how to
 * commit. Both setter methods switch the destination list to Local date-time kind and put it back
 * to Utc on exit.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Globalization;
using System.Linq;
using System.Text;
using System.ComponentModel;
using System.Web;
using Microsoft.SharePoint.Client;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using Pelvera.Dockit.AllList.Updating.Model;
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore:TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Commits the values already staged on the item and returns whether that worked.
        /// errorMessage is emptied on entry, and any exception is caught and turned into false with
        /// its message. On the updater paths status is not taken from the call, so a failure there
        /// shows up only as an exception.
        /// </summary>
        private bool UpdateMetadataValues(Item item, ref string errorMessage)
        {
            bool status = true;
            errorMessage = string.Empty;
            try
            {
                SPMetadataUpdateDetails updateDetails = null;
                // For _wssServerVersion 2 or higher, the system-field details are prepared first.
                // The updater or version-mode path is used only when version suppression is
                // requested, when a _doesItemContainsBDCField field was set in this pass, or when
                // the details include system fields. Otherwise a plain item.Update is enough.
                if (_wssServerVersion >= 2)
                {
                    updateDetails = PrepareSystemFieldsUpdateDetails(item);
                    if (_taskSettings.FileOptions.VersionSuppressRequired || this._doesItemContainsBDCField || updateDetails.UpdateType != SPMetadataUpdateType.DoNotIncludeSyetemField)
                    {
                        // The updater is used only when IsRomWSAccessible and canWebServiceUsed
                        // are both true. Otherwise the item is updated directly, with the version
                        // mode set only for that one Update call.
                        if (IsRomWSAccessible && canWebServiceUsed)
                        {
                            // Existing items are updated with the suppression flag and the
                            // prepared details, and new items are added instead. In both cases the
                            // logging reference is refreshed from the item afterwards.
                            if (item.IsExistingItem())
                            {
                                _x64updater.UpdateListItem(item, _taskSettings.FileOptions.VersionSuppressRequired, updateDetails);
                                _actionReferenceValue = item.GetReferenceDataForLogging();
                            }
                            else
                            {
                                _x64updater.AddListItem(item, true, updateDetails);
                                _actionReferenceValue = item.GetReferenceDataForLogging();
                            }
                        }
                        else
                        { 
                        item.SetSPMetadataVersionMode(_taskSettings.FileOptions.VersionSuppressRequired);
                        status = item.Update();
                        item.ResetSPMetadataVersionMode();
                        }
                    }
                    else
                    {
                        status = item.Update();
                    }
                }
                else if (IsRomWSAccessible)
                {
                    if (item.IsExistingItem() && _taskSettings.FileOptions.VersionSuppressRequired)
                    {
                        _x64updater.UpdateListItem(item, true);
                    }
                    else if (_doesItemContainsBDCField)
                    {
                        status = item.Update();
                        _x64updater.UpdateListItem(item, true);
                    }
                    else
                    {
                        item.SetSPMetadataVersionMode(_taskSettings.FileOptions.VersionSuppressRequired);
                        status = item.Update();
                        item.ResetSPMetadataVersionMode();
                    }
                    this.PersistSystemData(item);
                }
                else
                {
                    status = item.Update();
                }
                // The rename runs only after a successful commit. _newName is then cleared so the
                // same pending name is not applied again on a later call.
                if (status)
                {
                    Rename(item, _newName);
                    _newName = string.Empty;
                }
            }
            catch (Exception error)
            {
                errorMessage = error.Message;
                status = false;
            }
            return status;
        }
        /// <summary>
        /// Converts one raw string for one field and writes it to the item. It returns the error
        /// text, which is empty on success, and gives back the converted value through
        /// compiledMetadataValue. That value stays empty if an exception comes before the
        /// conversion. Exceptions are logged and their message is returned as the error.
        /// </summary>
        private string SetMetadataValue(Item item, SPMField field, string metadataValue, out string compiledMetadataValue)
        {
            string field2TypeName = string.Empty;
            string errorMesasage = string.Empty;
            compiledMetadataValue = string.Empty;
            try
            {
                // A business-data field sets the per-item flag that UpdateMetadataValues reads
                // later to pick the commit path. Its value is then handled by
                // SetMetadataValueForBDC.
                if (field.GetSPType() == XPlicaListFieldTypes.BusinessDataField)
                {
                    _doesItemContainsBDCField = true;
                    errorMesasage = SetMetadataValueForBDC(item, (BdcResolveManagement.SPField)field, metadataValue, out compiledMetadataValue);
                }

                    else if ((field.GetSPType() == XPlicaListFieldTypes.TaxonomyFieldTypeMulti) || (field.GetSPType() == XPlicaListFieldTypes.TaxonomyFieldType))
                    {
                        errorMesasage = SetMetadataValueForTaxonomy(item, field, metadataValue, out compiledMetadataValue);
                    }
                    else if (field.GetSPType() == XPlicaListFieldTypes.AudienceTargetingField)
                    {
                        // For audience targeting, any error from the compile step gets
                        // ErrorMessageCollector.ErrorDelimiterLiteral appended. The value is still
                        // written, prefixed with "[", so a compiled value "abc" is stored as
                        // "[abc".
                        errorMesasage = GetAudienceCompiledValue(metadataValue, out compiledMetadataValue);
                        if (!string.IsNullOrEmpty(errorMesasage))
                            errorMesasage += ErrorMessageCollector.ErrorDelimiterLiteral;

                        field2TypeName = "[" + compiledMetadataValue;
                        item.SetFieldValue(field.GetTargetFieldName(), field2TypeName);

                    }
                    else
                    {

                        // Date and time fields first have their target field set to the Local
                        // kind, and user fields call the same method without a kind. Any other
                        // type is left as it is before the generic conversion.
                        switch (field.GetSPType())
                        {
                            case XPlicaListFieldTypes.DateTimeField:
                            case XPlicaListFieldTypes.DateFieldOnly:
                            case XPlicaListFieldTypes.DateTimeFieldFriendlyDisplay:

                                item.SetFieldDateTimeKind(field.GetTargetFieldName(), DateTimeKind.Local);
                                break;
                            case XPlicaListFieldTypes.UserField:
                                item.SetFieldDateTimeKind(field.GetTargetFieldName());
                                break;

                        }

                    // The converted value is written even when the conversion returns an error
                    // text. The caller decides from that text whether to retry.
                    errorMesasage = field.ConvertToNativeStoreFormat(metadataValue, ref compiledMetadataValue, ref field2TypeName, false);
                    item.SetFieldValue(field, compiledMetadataValue);
                }
            }
            catch (Exception error)
            {
                errorMesasage = error.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Task execution", "Error while copying metadata for file/folder", error.Message);
            }
            return (errorMesasage);
        }
        /// <summary>
        /// Only the field whose SPDisplayName matches the configured reference column can be
        /// skipped. The match ignores case and uses the invariant culture. A null field or a field
        /// that does not match gives false, so it gets written.
        /// </summary>
        private bool HasReferenceFieldToBeSkipped(Item item, SPMField field)
        {
            try
            {
                if (field != null && string.Compare(_taskSettings.Metadata.ReferenceColumn, field.SPDisplayName, true, CultureInfo.InvariantCulture) == 0)
                {
                    // CreateNew and OverwriteItem write the reference field. Update and
                    // UpdateOrCreate skip it only when the item already exists. Any other action
                    // skips it.
                    switch (_action)
                    {
                        case ItemActionOptions.CreateNew:
                            return false;
                        case ItemActionOptions.Update:
                        case ItemActionOptions.UpdateOrCreate:
                            {
                                return item.IsExistingItem();
                            }
                        case ItemActionOptions.OverwriteItem:
                            {
                                return false;
                            }
                        default:
                            return true;
                    }
                }
            }
            catch (Exception error)
            {
                // If the check throws, it is logged and false is returned, so the field is written
                // rather than skipped.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Metadata update", "Error verifying referecne field update requirement for item", error.Message);
            }
            return false;
        }
        /// <summary>
        /// Writes every mapped column value for one item and returns the joined mandatory-field
        /// messages. mandatoryFieldValueError is set by PerformMandantoryFieldCheck. If an
        /// exception escapes the column loop, it is logged and the method returns an empty string.
        /// </summary>
        private string SetMetadataValues(Item item, DataRow metadataRow, out bool mandatoryFieldValueError, bool isFolderItem)
        {
            StringBuilder errorMessageBuilder = new StringBuilder();
            mandatoryFieldValueError = false;
            SPMField field = null;
            List<SPMField> fieldsProcessed = new List<SPMField>();// to trace whether this field processed already, many referencefields can be associated to a same field in destination library
            MappingColumns mappingcol = null;
            try
            {
                // The Local kind applies to the whole pass. The finally block sets it back to Utc
                // even after an exception, so the Local setting never lasts beyond this call.
                this._destinationList.SetFieldValueDateTimeKind(DateTimeKind.Local);
                List<DataColumn> mappedColumns = null;
                // The flag is cleared for each item so that a business-data field seen on an
                // earlier item cannot decide how this item is committed.
                this._doesItemContainsBDCField = false;
                if (isFolderItem)
                    mappedColumns = _listCache.FolderMetadataAssociatedFields;
                else
                    mappedColumns = _listCache.FileMetadataAssociatedFields;
                foreach (DataColumn column in mappedColumns)
                {
                    try
                    {
                        // A column with no associated field gives null and is skipped by the test
                        // below.
                        field = (Field)_listCache.ExternalSourceAssociatedFields[column];
                        // Structural target names and RecurrenceData (matched by display name) are
                        // never written. When several columns map to the same field, only the
                        // first one that gets past this test is used. For DOCKIT_TO_PORTAL,
                        // columns that are not in _metadataColumns are ignored.
                        if (field == null || string.Compare(XPlicaListFieldNames.RecurrenceData, field.SPDisplayName, true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.RowOrdinal, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.Attachments, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.Version, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.FileDirRef, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.Folder, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.FileLeafRef, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.GUID, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.FSObjType, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.FileRef, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.HTML_x0020_File_x0020_Type, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || fieldsProcessed.Contains(field)
                            || HasReferenceFieldToBeSkipped(item, field)
                            || (_taskType == TaskTypes.DOCKIT_TO_PORTAL && (!(this._metadataColumns.Contains(column)))))
                        //skipping process for these fields and fields which hv already done the process
                        {
                            continue;
                        }

                        // The field is marked before its value is set, so later columns that map
                        // to it are skipped even if this write fails.
                        fieldsProcessed.Add(field);
                        mappingcol = null;
                        string metadataValue = string.Empty;
                        string errorMesasage = string.Empty;
                        string compiledMetadataValue = string.Empty;

                        // For DOCKIT_TO_PORTAL with ExcelOverride, a column present in
                        // _metadataTable is read from the row by its own name, without trimming.
                        // Otherwise the first mapping of type "Column" whose Destination matches
                        // gives the Source column, and that value is trimmed; a Source missing
                        // from the table gives an empty value.
                        if (_taskType == TaskTypes.DOCKIT_TO_PORTAL)
                        {
                            if (_metadataTable != null && _metadataTable.Columns.Contains(column.ColumnName) && _taskSettings.Lookup.MappingOption == MappingOptions.ExcelOverride)
                            {
                                metadataValue = metadataRow[column.ColumnName].ToString();
                            }
                            else
                            {
                                // For example, a mapping with Source "SrcTitle" and Destination
                                // "Title" turns a row value of "  Report " into "Report" for the
                                // Title column. It also keeps that mapping so its default value
                                // can be used if the write fails.
                                foreach (MappingColumns map in _mappingSettings.ColumnMapping.Columns)
                                {
                                    if (string.Equals(map.type, "Column", StringComparison.InvariantCultureIgnoreCase)
                                        && string.Equals(map.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappingcol = map;
                                        if (_metadataTable.Columns.Contains(map.Source))
                                        {
                                            metadataValue = metadataRow[map.Source].ToString().Trim();
                                        }
                                        else
                                        {
                                            metadataValue = "";
                                        }
                                        break;
                                    }
                                }
                                // An empty result falls back to the row value under the column's
                                // own name, when the table has that column. If no mapping matched,
                                // mappingcol stays null and the default-value retry below does not
                                // apply.
                                if (string.IsNullOrEmpty(metadataValue) && _metadataTable.Columns.Contains(column.ColumnName))
                                    metadataValue = metadataRow[column.ColumnName.Trim()].ToString();
                            }
                        }
                        else
                            metadataValue = metadataRow[column.ColumnName].ToString();
                        string field2TypeName = string.Empty;
                        try
                        {
                            // Only for calendar type 1 fields, and only when the row's
                            // LinkFilename is "document" or "document_no_extension". The target
                            // field name must also equal the text of ExcelOverride or
                            // AppendToExcelValue. In that case the parsed date is turned into an
                            // end time.
                            if (field.GetSPFieldType().GetCalendarType() == 1 && _metadataTable != null)
                            {
                                if (_metadataTable.Columns.Contains(XPlicaListFieldNames.LinkFilename))
                                {
                                    if (string.Equals(metadataRow[XPlicaListFieldNames.LinkFilename].ToString(),
                                        "document".ToString(), StringComparison.InvariantCultureIgnoreCase)
                                        || string.Equals(metadataRow[XPlicaListFieldNames.LinkFilename].ToString(),
                                        "document_no_extension".ToString(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        metadataRow[XPlicaListFieldNames.LinkFilename].ToString();
                                        if (string.Equals(field.GetTargetFieldName(), MappingOptions.ExcelOverride.ToString(), StringComparison.InvariantCultureIgnoreCase)
                                            || string.Equals(field.GetTargetFieldName(), MappingOptions.AppendToExcelValue.ToString(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            DateTime dtTime = DateTime.MinValue;
                                            // useUserOverride is false, so the format comes from
                                            // the culture's default settings and not from any user
                                            // overrides on the machine.
                                            CultureInfo culture = new CultureInfo(field.GetSPFieldType().GetDatesCulture(), false);
                                            // TryParse uses the current culture. A value that does
                                            // not parse is passed on unchanged.
                                            if (DateTime.TryParse(metadataValue, out dtTime))
                                            {
                                                DateTime endDateTime = DateTime.MinValue;
                                                // With AppendToExcelValue, 14:30 on a given day
                                                // becomes 23:59 UTC that same day. With
                                                // ExcelOverride it becomes 00:00 UTC the next day.
                                                // The result is formatted with the field's date
                                                // culture.
                                                if (string.Equals(field.GetTargetFieldName(), MappingOptions.AppendToExcelValue.ToString(), StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    endDateTime = new DateTime(dtTime.Year, dtTime.Month, dtTime.Day, 23, 59, 0, DateTimeKind.Utc);
                                                }
                                                else
                                                {
                                                    endDateTime = new DateTime(dtTime.Year, dtTime.Month, dtTime.Day, 0, 0, 0, DateTimeKind.Utc).AddDays(1);
                                                }

                                                metadataValue = endDateTime.ToString(culture.DateTimeFormat);
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Metadata update", "DocumentSetEndTime updated", new object[] { "Doc Set End Time", field.GetTargetFieldName(), metadataValue });
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // An error here is logged and the column goes on with its value
                            // unchanged.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Metadata update", "DocumentSetEndTime updated", new object[] { "Doc Set End Time", ex.Message });
                        }
                        // If the first write fails and a mapping is known, its default value
                        // decides what happens next. The value NA makes the loop move on, and any
                        // other default is trimmed and written in place of the source value.
                        errorMesasage = SetMetadataValue(item, field, metadataValue, out compiledMetadataValue);
                        if (!string.IsNullOrEmpty(errorMesasage))
                        {
                            // mappingcol is reset for each column, so only this column's own
                            // mapping can supply a default value.
                            if (mappingcol != null)
                            {
                                //if default value is not configured in the mapping 
                                if (string.Equals(mappingcol.DefaultValue, XPlicaListFieldValue.NA, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // This skips the rest of the column, including the mandatory
                                    // check, so no error is reported for it.
                                    continue;
                                }
                                else
                                {
                                    metadataValue = mappingcol.DefaultValue.Trim();
                                    errorMesasage = SetMetadataValue(item, field, metadataValue, out compiledMetadataValue);
                                }
                            }
                        }
                        // User and multi-user fields that still fail get one more attempt. The
                        // non-empty value is split on ';', and each name goes through the user
                        // template and then the domain template. The names are joined again and
                        // written.
                        if (!string.IsNullOrEmpty(errorMesasage))
                        {
                            if ((field.GetSPType() == XPlicaListFieldTypes.UserMultiField) || (field.GetSPType() == XPlicaListFieldTypes.UserField))
                            {
                                if (!string.IsNullOrEmpty(metadataValue))
                                {
                                    string[] users = metadataValue.Split(';');
                                    string checkUserLogin = string.Empty;
                                    string sdomain = string.Empty;
                                    StringBuilder sUser = new StringBuilder();
                                    string ssiteResult = XPlicaListFieldValue.Resolved;
                                    foreach (string user in users)
                                    {
                                        checkUserLogin = user;
                                        //usertemplatesettings 
                                        this._permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.UserTemplateName, true, false, false);
                                        #region User Template
                                        if (_permissionMappingSettings != null)
                                        {
                                            // The first template entry whose trimmed Source equals
                                            // the name, ignoring case, replaces it with its
                                            // Destination, and names with no match keep their raw
                                            // form. The result is then resolved against the
                                            // server, and sdomain is filled by reference.
                                            if (this._permissionMappingSettings.PermissionsMapping.UsersList.Count > 0)
                                            {
                                                foreach (MappingUsers mappingUsers in this._permissionMappingSettings.PermissionsMapping.UsersList)
                                                {
                                                    checkUserLogin = user;
                                                    if (string.Equals(mappingUsers.Source.Trim(), user.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                    {

                                                        checkUserLogin = mappingUsers.Destination;
                                                        break;
                                                    }

                                                }
                                                // ssiteResult starts as Resolved and is only changed
                                                // here. So when there is no user template, or it is
                                                // empty, the domain step below still runs with the
                                                // value left from earlier.
                                                ssiteResult = _destinationList.ServerReference.ResolveUserIdBasedOnGroupMemberships(checkUserLogin, UserIDQueryType.LoginName, ref sdomain);

                                            }
                                        }
                                        #endregion  
                                        #region Domain Template
                                        // The domain step runs only when resolution gave Resolved
                                        // or ResolvedUsingTemplate. It splits the current login
                                        // into domain and user name and compares the domain with
                                        // each comma-separated Source of every domain entry.
                                        if (ssiteResult == XPlicaListFieldValue.Resolved || ssiteResult == XPlicaListFieldValue.ResolvedUsingTemplate)
                                        {
                                            this._permissionMappingSettings = PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.DomainTemplateName, false, true, false);
                                            if (_permissionMappingSettings != null && !string.IsNullOrEmpty(metadataValue))
                                            {
                                                List<MappingDomains> _domainList = _permissionMappingSettings.PermissionsMapping.DomainsList;
                                                NTFSAttributeReader ntfsAttribute = new NTFSAttributeReader();
                                                string userDomain = ntfsAttribute.GetUserDomain(checkUserLogin);
                                                string userLogin = ntfsAttribute.GetUserName(checkUserLogin);
                                                // The domain step works on the name as mapped so far
                                                // by the user template, or on the raw name.
                                                foreach (MappingDomains domains in _domainList)
                                                {
                                                    string[] stringSeparators = new string[] { "," };
                                                    // getting the correct value for domains on templates which may have multiple domain values
                                                    foreach (string domain in domains.Source.Split(stringSeparators, StringSplitOptions.None))
                                                    {
                                                        if (string.Equals(domain.Trim(), userDomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            if (domains.Destination.Contains("@"))
                                                            {
                                                                checkUserLogin = userLogin + "@" + domains.Destination;
                                                                // The break only leaves the inner loop over
                                                                // separators. Later domain entries are still checked
                                                                // against the original domain, so a later match
                                                                // replaces this result.
                                                                break;
                                                            }
                                                            else
                                                            {
                                                                checkUserLogin = domains.Destination + "\\" + userLogin;
                                                                break;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        #endregion
                                        // Each mapped name is followed by ';', and the trailing
                                        // one is trimmed before writing. So "a;b" is written as
                                        // "A2;B2" once both names are mapped.
                                        sUser.Append(checkUserLogin + ";");
                                    }
                                    // The result of this attempt replaces the earlier error, so
                                    // the mandatory check sees only the outcome of the last write.
                                    errorMesasage = SetMetadataValue(item, field, sUser.ToString().TrimEnd(';'), out compiledMetadataValue);
                                }

                            }
                        }
                        // Gets the final raw value, the converted value and the error, and may add
                        // a message and set mandatoryFieldValueError.
                        PerformMandantoryFieldCheck(field, metadataValue, compiledMetadataValue, errorMesasage, errorMessageBuilder, ref mandatoryFieldValueError);
                    }
                    catch (Exception ex)
                    {
                        // An exception in one column is logged, and the loop goes on with the next
                        // column.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(this._event, this._component, ex.Message);
                    }
                }
                return errorMessageBuilder.ToString();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this._event, this._component, ex.Message);
            }
            finally
            {
                this._destinationList.SetFieldValueDateTimeKind(DateTimeKind.Utc);
            }
            return string.Empty;

        }
        /// <summary>
        /// Uses the same column walk, skip rules, flag reset and Local-to-Utc handling as
        /// SetMetadataValues. For DOCKIT_TO_PORTAL, columns are filtered by name against
        /// _SpecificValueColumns. The value written is the text of the mapping's Source itself, not
        /// a value read from a source row.
        /// </summary>
        private string SetSpecificValues(Item item, DataRow metadataRow, out bool mandatoryFieldValueError, bool isFolderItem)
        {
            StringBuilder errorMessageBuilder = new StringBuilder();
            mandatoryFieldValueError = false;
            SPMField field = null;
            List<SPMField> fieldsProcessed = new List<SPMField>();// to trace whether this field processed already, many referencefields can be associated to a same field in destination library
            try
            {
                this._destinationList.SetFieldValueDateTimeKind(DateTimeKind.Local);
                List<DataColumn> mappedColumns = null;
                this._doesItemContainsBDCField = false;
                if (isFolderItem)
                    mappedColumns = _listCache.FolderMetadataAssociatedFields;
                else
                    mappedColumns = _listCache.FileMetadataAssociatedFields;
                foreach (DataColumn column in mappedColumns)
                {
                    try
                    {
                        // A column with no associated field gives null and is skipped.
                        field = (Field)_listCache.ExternalSourceAssociatedFields[column];
                        if (field == null || string.Compare(XPlicaListFieldNames.RecurrenceData, field.SPDisplayName, true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.RowOrdinal, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.Attachments, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.Version, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.FileDirRef, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.Folder, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.FileLeafRef, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.GUID, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.FSObjType, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.FileRef, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(XPlicaListFieldNames.HTML_x0020_File_x0020_Type, field.GetTargetFieldName(), true, CultureInfo.InvariantCulture) == 0
                            || fieldsProcessed.Contains(field)
                            || HasReferenceFieldToBeSkipped(item, field)
                            || (_taskType == TaskTypes.DOCKIT_TO_PORTAL && (!(this._SpecificValueColumns.Contains(column.ColumnName)))))
                        //skipping process for these fields and fields which hv already done the process
                        {
                            continue;
                        }

                        // The field is marked before writing, so later columns that map to it are
                        // skipped whatever the result.
                        fieldsProcessed.Add(field);
                        string errorMesasage = string.Empty;
                        string compiledMetadataValue = string.Empty;
                        string metadataValue = string.Empty;

                        // Every mapping whose Destination matches the column, of any type,
                        // overwrites the value, so the last match wins. For example, Source "
                        // Approved " becomes "Approved", and a column with no match is written as
                        // an empty string.
                        foreach (MappingColumns map in _mappingSettings.ColumnMapping.Columns)
                        {
                            if (string.Equals(map.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {

                                metadataValue = map.Source.Trim();


                            }
                        }


                        // There is no default-value or user-name retry here, so the first write's
                        // error goes straight to the mandatory check.
                        errorMesasage = SetMetadataValue(item, field, metadataValue, out compiledMetadataValue);
                        PerformMandantoryFieldCheck(field, metadataValue, compiledMetadataValue, errorMesasage, errorMessageBuilder, ref mandatoryFieldValueError);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(this._event, this._component, ex.Message);
                    }
                }
                return errorMessageBuilder.ToString();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(this._event, this._component, ex.Message);
            }
            finally
            {
                // The list goes back to Utc whether the loop finished or threw.
                this._destinationList.SetFieldValueDateTimeKind(DateTimeKind.Utc);
            }
            return string.Empty;

        }
    }
}
