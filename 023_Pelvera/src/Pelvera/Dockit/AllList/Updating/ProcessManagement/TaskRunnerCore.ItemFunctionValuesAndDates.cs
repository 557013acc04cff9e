/*
 * Writes function-evaluated metadata values and the created and modified system dates onto a
 * destination list item. SetFunctionValues walks the file or folder metadata columns from
 * _listCache and skips system and excluded fields. It evaluates each remaining column through
 * Evaluate and writes the result with SetMetadataValue. Person and user fields whose write fails
 * are retried through the user and domain mapping templates, and all messages are collected into
 * the return value. SetSystemDates computes each date from the task options, falls back to
 * alternate dates for import tasks, records error or warning state in shared fields, and writes
 * the date when the web service allows it. Both methods change the local time mode of
 * _destinationList, so the mode each one leaves behind affects later writes.
 */
using System;
using System.Collections.Generic;
using c = System;
using System.Globalization;
using System.Linq;
using System.Net.NetworkInformation;
using System.Reflection;
using System.Text;
using System.Web;
using System.Web.UI;
using v6 = System.ComponentModel;
using System.Security.Principal;
using System.Windows.Forms;
using System.Web.Services.Protocols;
using System.Collections.Concurrent;

using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.ListOperations;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.FieldOperations;
using Pelvera.SharePoint.Remoting.ViewOperations;
using Pelvera.SharePoint.Remoting.FolderOperations;
using Pelvera.SharePoint.Remoting.VersionOperations;
using Pelvera.SharePoint.Remoting.FileOperations;
using Pelvera.SharePoint.Remoting.ContentTypeOperations;
using Pelvera.SharePoint.Remoting.SiteOperations;
using Pelvera.SharePoint.Remoting.ContentManagement;
using Pelvera.SharePoint.Remoting.UserOperations;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.Serialization.Exceptions;
using Pelvera.Windows.Application.Text;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using Pelvera.Dockit.AllList.Updating.Controls;
using Pelvera.Dockit.AllList.Updating.Forms;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.Dockit.AllList.Updating.Utils;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        /// <summary>
        /// Returns the evaluation and mandatory-field messages joined together, or an empty string
        /// when none were recorded. mandatoryFieldValueError starts false and is raised only
        /// through PerformMandantoryFieldCheck. isFolderItem chooses between the folder and file
        /// column sets held in _listCache.
        /// </summary>
        private string SetFunctionValues(DrabedorList _item, c.Data.DataRow metadataRow, out bool mandatoryFieldValueError, bool isFolderItem)
        {
            // Holds function evaluation errors plus whatever PerformMandantoryFieldCheck appends;
            // its length decides the return value.
            StringBuilder sbMandantoryFieldError = new StringBuilder();
            mandatoryFieldValueError = false;
            DrabedorListFields rwField = null;

            // Fields already handled in this call; when several metadata columns resolve to the
            // same field, only the first of them is evaluated and written.
            List<DrabedorListFields> processedRWList = new List<DrabedorListFields>();

            try
            {

                // Sets local time mode before any value is written here; SetSystemDates leaves the
                // list in UTC mode after each date write, and this call switches it back.
                _destinationList.SetLocalTimeMode(c.DateTimeKind.Local);
                _doesItemContainsBDCField = false;
                List<c.Data.DataColumn> colMetaData = new List<c.Data.DataColumn>();
                // The empty list created just above is replaced in either branch by the cached
                // column set.
                if (isFolderItem)
                {
                    colMetaData = _listCache.FolderMetadataAssociatedFields;
                }
                else
                {
                    colMetaData = _listCache.FileMetadataAssociatedFields;
                }

                foreach (var metaDataCol in colMetaData)
                {
                    // Each column has its own try, so an exception on one column is logged and the
                    // loop goes on to the next one without adding a message to the returned text.
                    try
                    {

                        rwField = null;
                        // Looks up the destination field linked to this metadata column; a null
                        // result is skipped by the test below.
                        rwField = (Field)_listCache.ExternalSourceAssociatedFields[metaDataCol];

                        // Skips the column when the field is missing or is the Comments field by
                        // display name. It also skips fields whose internal name matches one of
                        // the system-field constants, compared case-insensitively. Fields already
                        // processed, reference fields that HasReferenceFieldToBeSkipped rejects
                        // for this item, and columns not listed in _FunctionValueColumns are
                        // skipped too.
                        if (rwField == null || string.Compare(StringConstantsLabelsWrapper.Instance.CommentsText, rwField.DisplayName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(StringConstantsLabelsWrapper.Instance.FileLeafRefText, rwField.InternalName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(StringConstantsLabelsWrapper.Instance.FileCreatedDate, rwField.InternalName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(StringConstantsLabelsWrapper.Instance.FileLastModified, rwField.InternalName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(StringConstantsLabelsWrapper.Instance.FileDirRefText, rwField.InternalName, true, CultureInfo.InvariantCulture) == 0 ||
                             string.Compare(StringConstantsLabelsWrapper.Instance.FilePathText, rwField.InternalName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(StringConstantsLabelsWrapper.Instance.FSObjTypeText, rwField.InternalName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(StringConstantsLabelsWrapper.Instance.VersionText, rwField.InternalName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(StringConstantsLabelsWrapper.Instance.IdText, rwField.InternalName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(StringConstantsLabelsWrapper.Instance.GUIDText, rwField.InternalName, true, CultureInfo.InvariantCulture) == 0 ||
                            string.Compare(StringConstantsLabelsWrapper.Instance.AttachmentsText, rwField.InternalName, true, CultureInfo.InvariantCulture) == 0 ||
                            processedRWList.Contains(rwField) || HasReferenceFieldToBeSkipped(_item, rwField) || !(_FunctionValueColumns).Contains(metaDataCol.ColumnName))
                        {
                            continue;
                        }

                        // Recorded before the value is written, so a field whose write throws
                        // still counts as processed for any later column that maps to it.
                        processedRWList.Add(rwField);

                        string result = string.Empty;
                        // Finds the mapping whose Destination equals this column, ignoring case;
                        // the first match ends the search whether or not evaluation succeeds. With
                        // no match, result stays empty and that empty value is still written
                        // below.
                        foreach (var metaSetting in _mappingSettings.ColumnMapping.Columns)
                        {
                            if (string.Equals(metaSetting.Destination, metaDataCol.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                            {

                                // Reading the Source column throws when the row lacks it; the
                                // per-column catch then logs the exception and the column is not
                                // written.
                                string value = metadataRow[metaSetting.Source].ToString().Trim();
                                // Evaluate works from the column name and the whole row; its error
                                // text comes back in the shared _FunctionerrorMessage field, which
                                // each evaluation overwrites.
                                result = Evaluate(metaDataCol.ColumnName, metadataRow, out _FunctionerrorMessage);
                                if (string.IsNullOrEmpty(_FunctionerrorMessage))
                                {
                                    break;
                                }
                                else
                                {
                                    // The evaluation error is recorded with the destination name,
                                    // but result, possibly empty, is still passed on to
                                    // SetMetadataValue.
                                    sbMandantoryFieldError.Append(StringConstantsLabelsWrapper.Instance.ErrWhileEvalFunction + metaSetting.Destination + StringConstantsLabelsWrapper.Instance.HyphenText + _FunctionerrorMessage);
                                    break;
                                }

                            }
                        }

                        string strDestValue = string.Empty;
                        string errorMessage = string.Empty;
                        // First write attempt with the evaluated text as it is; SetMetadataValue
                        // fills strDestValue, and a non-empty return means the write failed.
                        errorMessage = SetMetadataValue(_item, rwField, result, out strDestValue);


                        if (!string.IsNullOrEmpty(errorMessage))
                        {
                            // Only person and user fields get a second attempt. Each
                            // semicolon-separated name is translated through the user mapping
                            // template, and through the domain template when the user lookup
                            // status allows it.
                            if (rwField.FieldType == StringConstantsLabelsWrapper.Instance.PersonText || rwField.FieldType == StringConstantsLabelsWrapper.Instance.UserText)
                            {
                                // Loads the user template named in the lookup settings; the shared
                                // _permissionMappingSettings field is replaced here and replaced
                                // again by the domain template inside the loop.
                                _permissionMappingSettings = Pelvera.DMS.Controls.PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.UserTemplateName, true);
                                if (_permissionMappingSettings != null && _permissionMappingSettings.PermissionsMapping.UsersList.Count > 0)
                                {
                                    // Splitting on ';' gives two names for "A;B"; an empty result
                                    // gives a single empty name.
                                    string[] val = result.Split(';');
                                    List<MappingUsers> usrMapping = _permissionMappingSettings.PermissionsMapping.UsersList;

                                    string strDestUser = string.Empty;
                                    string destUserName = string.Empty;
                                    StringBuilder valUsr = new StringBuilder();
                                    string status = StringConstantsLabelsWrapper.Instance.errorText;
                                    foreach (string source in val)
                                    {
                                        // strDestUser is reset to the source name on each pass. It
                                        // therefore keeps the source unless a mapping's Source
                                        // matches it (trimmed, ignoring case), in which case the
                                        // first matching Destination is used.
                                        foreach (MappingUsers map in usrMapping)
                                        {
                                            strDestUser = source;
                                            if (string.Equals(map.Source.Trim(), source.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                strDestUser = map.Destination;
                                                break;
                                            }
                                        }

                                        // Looks the translated name up by display name through the
                                        // destination web service; the returned status string
                                        // decides whether domain mapping runs.
                                        status = _destinationList.GetWebService().GetUserId(strDestUser, UserIDQueryType.DisplayName, ref destUserName);
                                        // Domain mapping runs when the status equals either the
                                        // errorText or the SuccessText constant; any other status
                                        // keeps the user-mapped name.
                                        if (status == StringConstantsLabelsWrapper.Instance.errorText || status == StringConstantsLabelsWrapper.Instance.SuccessText)
                                        {
                                            // Loads the domain template; usrMapping already holds
                                            // the user list, so later names in this loop still use
                                            // the user mapping.
                                            _permissionMappingSettings = Pelvera.DMS.Controls.PermissionsMappingSettings.CreateInstance(_taskSettings.Lookup.DomainTemplateName, false, true);
                                            if (_permissionMappingSettings != null && !string.IsNullOrEmpty(result))
                                            {
                                                List<MappingDomains> domMapping = _permissionMappingSettings.PermissionsMapping.DomainsList;
                                                Pelvera.DMS.NTFSAttributeReader ntfsAttribute = new Pelvera.DMS.NTFSAttributeReader();
                                                // Domain and account parts come from the original
                                                // source name, and strDestUser is reset to that
                                                // source, so the domain path replaces the
                                                // user-mapped name.
                                                string accDomain = ntfsAttribute.GetUserDomain(source);
                                                string accName = ntfsAttribute.GetUserName(source);
                                                strDestUser = source;
                                                // Each mapping's Source is a comma-separated list of
                                                // domains; a match stops only the inner loop, so a
                                                // later mapping that also matches overrides the
                                                // earlier result.
                                                foreach (MappingDomains domMap in domMapping)
                                                {
                                                    foreach (string dom in domMap.Source.Split(','))
                                                    {
                                                        if (string.Equals(dom.Trim(), accDomain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            // A Destination containing AtSymbol is joined after
                                                            // the account name with UpnSeparatorText; otherwise
                                                            // the result takes the backslash form, e.g.
                                                            // Destination NEWDOM and account acct give
                                                            // NEWDOM\acct.
                                                            if (domMap.Destination.Contains(StringConstantsLabelsWrapper.Instance.AtSymbol))
                                                            {
                                                                strDestUser = accName + StringConstantsLabelsWrapper.Instance.UpnSeparatorText + domMap.Destination;
                                                                break;
                                                            }
                                                            else
                                                            {
                                                                strDestUser = domMap.Destination + "\\" + accName;
                                                                break;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                        // Each translated name is followed by SemiColonText; any
                                        // trailing ';' is trimmed before the second write.
                                        valUsr.Append(strDestUser + StringConstantsLabelsWrapper.Instance.SemiColonText);
                                    }
                                    // Second write attempt; its message replaces the first and is
                                    // the one the mandatory check receives.
                                    errorMessage = SetMetadataValue(_item, rwField, valUsr.ToString().TrimEnd(';'), out strDestValue);
                                }
                            }
                        }

                        // Runs for every column that was not skipped, with the evaluated value,
                        // the value SetMetadataValue reported and the latest write error; it may
                        // append to the builder and raise mandatoryFieldValueError.
                        PerformMandantoryFieldCheck(rwField, result, strDestValue, errorMessage, sbMandantoryFieldError, ref mandatoryFieldValueError);
                    }

                    catch (c.Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ExceptionOccuredMethodType.SetFunctionValues.ToString(), ErrorLogEntryType.Error, ex.Message);
                    }
                }

                // With no recorded messages the method returns an empty string; otherwise it
                // returns all messages in the order they were appended.
                if (sbMandantoryFieldError.Length == 0)
                {
                    return string.Empty;
                }
                else
                {
                    return sbMandantoryFieldError.ToString();
                }

            }
            catch (c.Exception ex)
            {
                // An exception outside the per-column loop, such as one from reading the column
                // sets, is logged, and the method returns empty, dropping any messages already
                // gathered.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExceptionOccuredMethodType.SetFunctionValues.ToString(), ErrorLogEntryType.Error, ex.Message);
            }

            return string.Empty;
        }

        /// <summary>
        /// Handles the created and modified dates independently, each only when its import flag is
        /// set. Results go to the shared _isCreatedDateError/_createdDateErrorDescription and
        /// _isModifiedDateError/_modifiedDateErrorDescription fields, and _haswarning marks
        /// messages that describe a fallback rather than a failure. The local value is kept in
        /// _fileTimeCreated or _fileTimeLastModified and the source value in the matching Utc
        /// field.
        /// </summary>
        private void SetSystemDates(DrabedorList _item)
        {
            //file created date
            if (_taskSettings.Metadata.ImportFileCreatedDate)
            {
                string colValue = "";
                string errPart = "";
                // Reset for each date, so a warning or error from an earlier item or from the
                // other date does not carry over.
                _haswarning = false;
                _isCreatedDateError = false;
                _createdDateErrorDescription = "";

                // MinValue in the UTC field is the marker that tells the writer to use the local
                // value instead.
                DateTime datImpFileTimeUtc = DateTime.MinValue;

                // A non-empty message means the service cannot take this date; nothing is computed
                // or written, and the message becomes the created-date error.
                errPart = CheckServiceStatusForSystemDate(true, true);
                if (string.IsNullOrEmpty(errPart))
                {
                    // Clears any UTC value left from an earlier item, so only the source options
                    // below can select the UTC write path.
                    _fileTimeCreatedUtc = datImpFileTimeUtc;
                    switch (_taskSettings.Metadata.FileCreatedDateOptions)
                    {
                        case MetadataSystemDateUpdateOptions.CurrentSystemDateTime:
                            _fileTimeCreated = DateTime.Now;
                            break;
                        case MetadataSystemDateUpdateOptions.SpecifiedDateValue:
                            _fileTimeCreated = DateTime.MinValue;
                            try
                            {
                                // Parses the configured text in the current culture; on failure
                                // the error is recorded and the current time is used instead.
                                _fileTimeCreated = DateTime.Parse(_taskSettings.Metadata.FileCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (c.Exception ex)
                            {
                                errPart = StringConstantsLabelsWrapper.Instance.ErrWhileConvertingDate + ex.Message + StringConstantsLabelsWrapper.Instance.UsingDateFormat + _taskSettings.Metadata.FileCreatedDate + StringConstantsLabelsWrapper.Instance.DotText;
                                _fileTimeCreated = DateTime.Now;
                            }
                            break;
                        case MetadataSystemDateUpdateOptions.ColumnOptions:
                            // Now stays as the value when there is no metadata row, and errPart is
                            // then left empty.
                            _fileTimeCreated = DateTime.Now;
                            if (_metadataRow != null)
                            {
                                if (_metadataTable.Columns.Contains(_taskSettings.Metadata.FileCreatedDate))
                                {
                                    colValue = _metadataRow[_taskSettings.Metadata.FileCreatedDate].ToString();
                                }
                                else
                                {
                                    // A missing column falls back to the current time as text and
                                    // records an error; parsing still runs below, and if it fails,
                                    // its message replaces the missing-column message.
                                    colValue = DateTime.Now.ToString();
                                    errPart = StringConstantsLabelsWrapper.Instance.DateColumnVariable + _taskSettings.Metadata.FileCreatedDate + StringConstantsLabelsWrapper.Instance.ColumnNoLongerExists;
                                }

                                // Joins the task's date and time formats with SpaceText; for
                                // example, DateFormat dd/MM/yyyy and TimeFormat HH:mm require the
                                // cell text to match both patterns around SpaceText exactly under
                                // the invariant culture.
                                string datTimeVal = _taskSettings.Lookup.DateFormat + StringConstantsLabelsWrapper.Instance.SpaceText + _taskSettings.Lookup.TimeFormat;
                                try
                                {
                                    // When the joined format trims to empty, the cell is parsed
                                    // freely in the current culture instead.
                                    if (datTimeVal.Trim() == "")
                                    {
                                        _fileTimeCreated = DateTime.Parse(colValue, System.Globalization.CultureInfo.CurrentCulture);
                                    }
                                    else
                                    {
                                        _fileTimeCreated = DateTime.ParseExact(colValue, datTimeVal.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                    }
                                }
                                catch (c.Exception ex)
                                {
                                    errPart = StringConstantsLabelsWrapper.Instance.ErrWhileConvertingColumnDate + _taskSettings.Metadata.FileCreatedDate + StringConstantsLabelsWrapper.Instance.ColumnDateFormatErrorText + ex.Message + StringConstantsLabelsWrapper.Instance.SpaceText + StringFormat.Quotes(colValue);
                                    _fileTimeCreated = DateTime.Now;
                                }
                            }
                            break;

                        // Both source options take the source created time for the created date
                        // and store it in the UTC field.
                        case MetadataSystemDateUpdateOptions.SourceCreatedDateTime:
                        case MetadataSystemDateUpdateOptions.SourceLastModifiedDateTime:
                            string strCreVal = "";
                            try
                            {
                                _fileTimeCreatedUtc = _item.GetSourceCreatedDateTime();
                            }
                            catch (c.Exception ex)
                            {
                                errPart = StringConstantsLabelsWrapper.Instance.ErrWhileConvertingDate + ex.Message + StringConstantsLabelsWrapper.Instance.UsingDateFormat + strCreVal + StringConstantsLabelsWrapper.Instance.DotText;
                                // On failure the UTC field returns to MinValue, so the local value
                                // is written instead.
                                _fileTimeCreatedUtc = datImpFileTimeUtc;
                            }
                            break;
                        default:
                            // An option not handled above is reported as not specified in the
                            // task.
                            errPart = StringConstantsLabelsWrapper.Instance.DateTypeText + _taskSettings.Metadata.FileCreatedDateOptions.ToString() + StringConstantsLabelsWrapper.Instance.NotSpecifiedInTask;
                            break;
                    }

                    if (!string.IsNullOrEmpty(errPart))
                    {
                        // The fallback applies only to import tasks that have mapping settings;
                        // for other tasks the message stays an error.
                        if (_mappingSettings != null && _taskType == TaskType.Import.Value)
                        {
                            // Any AlternateFileCreatedDate other than NoText, compared ignoring
                            // case, is parsed in the current culture as a replacement date.
                            if (!string.Equals(_mappingSettings.MetadataSettings.AlternateFileCreatedDate, StringConstantsLabelsWrapper.Instance.NoText, StringComparison.InvariantCultureIgnoreCase))
                            {
                                _fileTimeCreated = DateTime.MinValue;
                                try
                                {
                                    _fileTimeCreated = DateTime.Parse(_mappingSettings.MetadataSettings.AlternateFileCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                    errPart = string.Empty;
                                }
                                catch (c.Exception ex)
                                {
                                    // A failed alternate parse leaves MinValue as the local value
                                    // and keeps an error that is not a warning.
                                    _fileTimeCreated = DateTime.MinValue;
                                    errPart = StringConstantsLabelsWrapper.Instance.ErrWhileConvertingDate + ex.Message + StringConstantsLabelsWrapper.Instance.UsingDateFormat + _mappingSettings.MetadataSettings.AlternateFileCreatedDate + StringConstantsLabelsWrapper.Instance.InputDateFromMappingSettingsFile;
                                }
                                if (string.IsNullOrEmpty(errPart))
                                {
                                    // A successful alternate parse turns the failure into a
                                    // warning naming the alternate date that was used.
                                    errPart = StringConstantsLabelsWrapper.Instance.FileFollowingDateUsedInplaceText + _mappingSettings.MetadataSettings.AlternateFileCreatedDate + StringConstantsLabelsWrapper.Instance.AlternateFileCreatedDateUsed;
                                    _haswarning = true;
                                }
                            }
                            else
                            {
                                // With NoText, the date computed above is kept and a warning names
                                // today's short date.
                                _haswarning = true;
                                errPart = StringConstantsLabelsWrapper.Instance.FileFollowingDateUsedInplaceText + DateTime.Now.ToShortDateString() + StringConstantsLabelsWrapper.Instance.AlternateFileCreatedDateUsed;
                            }
                        }

                    }
                    if (!string.IsNullOrEmpty(errPart))
                    {
                        // Warnings are stored as the plain message without raising the error flag;
                        // errors are wrapped by AppendActionString with the created-date action
                        // text and flagged.
                        if (_haswarning)
                        {
                            _createdDateErrorDescription = errPart;
                        }
                        else
                        {
                            _createdDateErrorDescription = AppendActionString(StringConstantsLabelsWrapper.Instance.SetFileCreatedDateText, errPart);
                            _isCreatedDateError = true;
                        }
                    }
                    // The write depends only on the service capability, not on the error state
                    // above, so a flagged error still writes the fallback value.
                    if (_item.GetWebService().CanSetSystemDates())
                    {
                        DrabedorListFields tVal = _destinationList.GetFields().GetFieldByInternalName(StringConstantsLabelsWrapper.Instance.FileCreatedDate);

                        // With no UTC value, the local time is written with the list briefly in
                        // Unspecified mode and the field kind set to Unspecified, and the list is
                        // then left in UTC mode. Otherwise both the list mode and the field kind
                        // are UTC; both paths format with the LocalDateTime pattern.
                        if (_fileTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            _destinationList.SetLocalTimeMode(DateTimeKind.Unspecified);
                            _item.SetFieldValue(tVal, _fileTimeCreated.ToString(StringConstantsLabelsWrapper.Instance.LocalDateTime));
                            _item.SetDateTimeKind(StringConstantsLabelsWrapper.Instance.FileCreatedDate, DateTimeKind.Unspecified);
                            _destinationList.SetLocalTimeMode(DateTimeKind.Utc);
                        }
                        else
                        {
                            _destinationList.SetLocalTimeMode(DateTimeKind.Utc);
                            _item.SetFieldValue(tVal, _fileTimeCreatedUtc.ToString(StringConstantsLabelsWrapper.Instance.LocalDateTime));
                            _item.SetDateTimeKind(StringConstantsLabelsWrapper.Instance.FileCreatedDate, DateTimeKind.Utc);
                        }
                    }
                }
                else
                {
                    // The service check failed, so the created date is not written and is flagged
                    // as an error.
                    _isCreatedDateError = true;
                    _createdDateErrorDescription = AppendActionString(StringConstantsLabelsWrapper.Instance.SetFileCreatedDateText, errPart);
                }
            }


            // The modified date follows the same steps as the created date, using the
            // FileModifiedDate settings, the FileLastModified field and the modified-date error
            // fields.
            if (_taskSettings.Metadata.ImportFileModifiedDate)
            {
                string colValue = "";
                string errPart = "";
                _haswarning = false;
                _isModifiedDateError = false;
                _modifiedDateErrorDescription = "";

                // Same service check with the second flag false; a non-empty message blocks the
                // modified date.
                errPart = CheckServiceStatusForSystemDate(true, false);
                if (string.IsNullOrEmpty(errPart))
                {

                    switch (_taskSettings.Metadata.FileModifiedDateOptions)
                    {
                        case MetadataSystemDateUpdateOptions.CurrentSystemDateTime:
                            _fileTimeLastModified = DateTime.Now;
                            break;
                        case MetadataSystemDateUpdateOptions.SpecifiedDateValue:
                            _fileTimeLastModified = DateTime.MinValue;
                            try
                            {
                                _fileTimeLastModified = DateTime.Parse(_taskSettings.Metadata.FileModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (c.Exception ex)
                            {
                                errPart = StringConstantsLabelsWrapper.Instance.ErrWhileConvertingDate + ex.Message + StringConstantsLabelsWrapper.Instance.UsingDateFormat + _taskSettings.Metadata.FileModifiedDate + StringConstantsLabelsWrapper.Instance.DotText;
                                _fileTimeLastModified = DateTime.Now;
                            }
                            break;
                        case MetadataSystemDateUpdateOptions.ColumnOptions:
                            _fileTimeLastModified = DateTime.Now;
                            if (_metadataRow != null)
                            {
                                if (_metadataTable.Columns.Contains(_taskSettings.Metadata.FileModifiedDate))
                                {
                                    colValue = _metadataRow[_taskSettings.Metadata.FileModifiedDate].ToString();
                                }
                                else
                                {
                                    colValue = DateTime.Now.ToString();
                                    errPart = StringConstantsLabelsWrapper.Instance.DateColumnVariable + _taskSettings.Metadata.FileModifiedDate + StringConstantsLabelsWrapper.Instance.ColumnNoLongerExists;
                                }

                                string datTimeVal = _taskSettings.Lookup.DateFormat + StringConstantsLabelsWrapper.Instance.SpaceText + _taskSettings.Lookup.TimeFormat;
                                try
                                {
                                    if (datTimeVal.Trim() == "")
                                    {
                                        _fileTimeLastModified = DateTime.Parse(colValue, System.Globalization.CultureInfo.CurrentCulture);
                                    }
                                    else
                                    {
                                        _fileTimeLastModified = DateTime.ParseExact(colValue, datTimeVal.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                    }
                                }
                                catch (c.Exception ex)
                                {
                                    errPart = StringConstantsLabelsWrapper.Instance.ErrWhileConvertingColumnDate + _taskSettings.Metadata.FileModifiedDate + StringConstantsLabelsWrapper.Instance.ColumnDateFormatErrorText + ex.Message + StringConstantsLabelsWrapper.Instance.SpaceText + StringFormat.Quotes(colValue);
                                    _fileTimeLastModified = DateTime.Now;
                                }
                            }
                            break;
                        // Both source options take the source last-modified time for the modified
                        // date.
                        case MetadataSystemDateUpdateOptions.SourceCreatedDateTime:
                        case MetadataSystemDateUpdateOptions.SourceLastModifiedDateTime:
                            string strCreVal = "";
                            try
                            {
                                _fileTimeLastModifiedUtc = _item.GetSourceLastModifiedDateTime();
                            }
                            catch (c.Exception ex)
                            {
                                errPart = StringConstantsLabelsWrapper.Instance.ErrWhileConvertingDate + ex.Message + StringConstantsLabelsWrapper.Instance.UsingDateFormat + strCreVal + StringConstantsLabelsWrapper.Instance.DotText;
                                // MinValue selects the local write path.
                                _fileTimeLastModifiedUtc = DateTime.MinValue;
                            }
                            break;
                        default:
                            errPart = StringConstantsLabelsWrapper.Instance.DateTypeText + _taskSettings.Metadata.FileModifiedDateOptions.ToString() + StringConstantsLabelsWrapper.Instance.ModifiedDateNotSpecifiedInTask;
                            break;
                    }

                    if (!string.IsNullOrEmpty(errPart))
                    {
                        // Same import-only fallback as for the created date, using
                        // AlternateFileModifiedDate.
                        if (_mappingSettings != null && _taskType == TaskType.Import.Value)
                        {
                            if (!string.Equals(_mappingSettings.MetadataSettings.AlternateFileModifiedDate, StringConstantsLabelsWrapper.Instance.NoText, StringComparison.InvariantCultureIgnoreCase))
                            {
                                _fileTimeLastModified = DateTime.MinValue;
                                try
                                {
                                    _fileTimeLastModified = DateTime.Parse(_mappingSettings.MetadataSettings.AlternateFileModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                    errPart = string.Empty;
                                }
                                catch (c.Exception ex)
                                {
                                    _fileTimeLastModified = DateTime.MinValue;
                                    errPart = StringConstantsLabelsWrapper.Instance.ErrWhileConvertingDate + ex.Message + StringConstantsLabelsWrapper.Instance.UsingDateFormat + _mappingSettings.MetadataSettings.AlternateFileModifiedDate + StringConstantsLabelsWrapper.Instance.InputDateFromMappingSettingsFile;
                                }
                                if (string.IsNullOrEmpty(errPart))
                                {
                                    errPart = StringConstantsLabelsWrapper.Instance.FileFollowingDateUsedInplaceText + _mappingSettings.MetadataSettings.AlternateFileModifiedDate + StringConstantsLabelsWrapper.Instance.AlternateFileModifiedDateUsed;
                                    _haswarning = true;
                                }
                            }
                            else
                            {
                                _haswarning = true;
                                errPart = StringConstantsLabelsWrapper.Instance.FileFollowingDateUsedInplaceText + DateTime.Now.ToShortDateString() + StringConstantsLabelsWrapper.Instance.AlternateFileModifiedDateUsed;
                            }
                        }

                    }
                    if (!string.IsNullOrEmpty(errPart))
                    {
                        // Warning and error are split as for the created date, with the
                        // modified-date action text.
                        if (_haswarning)
                        {
                            _modifiedDateErrorDescription = errPart;
                        }
                        else
                        {
                            _modifiedDateErrorDescription = AppendActionString(StringConstantsLabelsWrapper.Instance.SetFileModifiedDateText, errPart);
                            _isModifiedDateError = true;
                        }
                    }

                    // Written only when the service allows it, with the same Unspecified-then-UTC
                    // mode switching as the created date.
                    if (_item.GetWebService().CanSetSystemDates())
                    {
                        DrabedorListFields tVal = _destinationList.GetFields().GetFieldByInternalName(StringConstantsLabelsWrapper.Instance.FileLastModified);

                        if (_fileTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            _destinationList.SetLocalTimeMode(DateTimeKind.Unspecified);
                            _item.SetFieldValue(tVal, _fileTimeLastModified.ToString(StringConstantsLabelsWrapper.Instance.LocalDateTime));
                            _item.SetDateTimeKind(StringConstantsLabelsWrapper.Instance.FileLastModified, DateTimeKind.Unspecified);
                            _destinationList.SetLocalTimeMode(DateTimeKind.Utc);
                        }
                        else
                        {
                            _destinationList.SetLocalTimeMode(DateTimeKind.Utc);
                            _item.SetFieldValue(tVal, _fileTimeLastModifiedUtc.ToString(StringConstantsLabelsWrapper.Instance.LocalDateTime));
                            _item.SetDateTimeKind(StringConstantsLabelsWrapper.Instance.FileLastModified, DateTimeKind.Utc);
                        }
                    }
                }
                else
                {
                    // The service check failed, so the modified date is not written and is flagged
                    // as an error.
                    _modifiedDateErrorDescription = AppendActionString(StringConstantsLabelsWrapper.Instance.SetFileModifiedDateText, errPart);
                    _isModifiedDateError = true;
                }
            }
        }
    }
}
