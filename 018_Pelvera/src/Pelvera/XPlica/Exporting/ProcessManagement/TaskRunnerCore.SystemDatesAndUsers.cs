/*
 * Fills in the created and modified system dates and users for one item being exported. The
 * settings come from _columnMappingSettings and _taskSettings, and the per-item data comes from
 * _propertiesTable, _metadataRow and source-user fields of this partial class. For each of the
 * four values, the code first checks a service status. It then picks a source: none, a mapped
 * SharePoint column, a configured value, or a column of the metadata row. If that yields a message
 * and a column mapping template is set, it tries a configured alternate. Each outcome is written
 * to shared fields (a value, an error flag and a description), so the item's data must be loaded
 * before SetSystemDates or SetSystemUsers is called.
 */
using System;
using System.Linq;
using System.Web.Services.Protocols;
using System.Xml.XPath;
using DocumentFormat.OpenXml.Packaging;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.WorkflowServices;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting.WS;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.DataManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using ListItemCollection = Microsoft.SharePoint.Client.ListItemCollection;
using ListItem = Pelvera.SharePoint.Remoting.SPListItem;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// ///Setting System dates
        /// </summary>
        private void SetSystemDates(ListItem item)
        {
            string serviceStatusErrorDate = "";
            // isAlternative records whether a fallback was accepted. It decides whether the final
            // message is stored as a plain note or as an error, and it is reset before the
            // modified-date part.
            bool isAlternative = false;
            // The created-date check passes (true, true) and the modified-date check further down
            // passes (true, false). An empty string means the service is usable; any other text is
            // the error to report.
            serviceStatusErrorDate = CheckServiceStatusForSystemDate(true, true);
            // The created date is still processed after a failed status check when the destination
            // site version casts to an integer above 1. In that case the status text is dropped
            // and no error comes from it. The modified-date check below has no such version
            // exception.
            if (serviceStatusErrorDate == "" || (int)_destinationList.SharepointSiteVersion > 1)
            {
                // When importing the created date is off, nothing below runs, so _fileTimeCreated
                // and the created-date error fields keep whatever they held before this call.
                if (_columnMappingSettings.MetadataSettings.ImportFileCreatedDate == true)
                {
                    // errorForCreatedDate holds the raw text being parsed so it can be quoted in
                    // messages. särrorCreatedDates collects the message; if it stays empty, the
                    // created date succeeded and no fallback is tried.
                    string errorForCreatedDate = "";
                    string särrorCreatedDates = "";
                    switch (_columnMappingSettings.MetadataSettings.FileCreatedDateOptions)
                    {
                        case SystemDateUpdateOptions.NotApplicable:
                            {
                                // NotApplicable stores DateTime.MinValue, the same value every
                                // failure path below leaves in _fileTimeCreated.
                                _fileTimeCreated = DateTime.MinValue;
                                break;
                            }
                        case SystemDateUpdateOptions.SharePointColumn:
                            {
                                FieldInfoEntity buildIn = null;
                                // The built-in created field is found in the mapped system fields
                                // under XPlicaText.CreatedFilename, and its value is read from
                                // _propertiesTable by the field's RPC internal name. If the
                                // mapping or the property is null, nothing is assigned. If the key
                                // is missing, the else branch copies the ticks of _fileTimeCreated
                                // into _fileTimeCreatedUtc and only relabels the kind as UTC, so
                                // 14:00 stays 14:00 with no offset applied.
                                if (_listCache.MappedSystemFields.TryGetValue(XPlicaText.CreatedFilename, out buildIn))
                                {
                                    if (buildIn != null)
                                    {
                                        if (_propertiesTable[RpcText.GetRpcInternalName(buildIn.FieldName)] != null)
                                        {
                                            try
                                            {
                                                // The value goes into _fileTimeCreatedUtc rather
                                                // than _fileTimeCreated, with no ToUniversalTime
                                                // step. The bool result of TryParse is ignored, so
                                                // unparsable text leaves DateTime.MinValue there
                                                // without producing a message.
                                                DateTime.TryParse(_propertiesTable[RpcText.GetRpcInternalName(buildIn.FieldName)].ToString(), out _fileTimeCreatedUtc);
                                            }
                                            catch (Exception csdt)
                                            {
                                                // The message joins the setting, a hint, the
                                                // exception text and the quoted raw input. In this
                                                // case errorForCreatedDate was never filled, so the
                                                // quotes enclose an empty string.
                                                särrorCreatedDates = XPlicaText.Metadata + _columnMappingSettings.MetadataSettings.FileCreatedDate + XPlicaText.SystemDateModeErrorHint + csdt.Message + XPlicaText.Divide + StringFormat.Quotes(errorForCreatedDate);
                                                _fileTimeCreated = DateTime.MinValue;
                                                isAlternative = false;
                                            }
                                        }

                                    }
                                }
                                else { _fileTimeCreatedUtc = new DateTime(_fileTimeCreated.Ticks, DateTimeKind.Utc); }
                                break;
                            }
                        case SystemDateUpdateOptions.Specified:
                            {
                                // _fileTimeCreated is cleared first, so a parse failure cannot
                                // leave the previous item's date in place.
                                _fileTimeCreated = DateTime.MinValue;
                                errorForCreatedDate = _columnMappingSettings.MetadataSettings.FileCreatedDate;
                                try
                                {
                                    // The configured text is read with the current culture, so day
                                    // and month order follows the machine's regional settings. For
                                    // site versions above 1 the result is converted to UTC, and a
                                    // value without an offset is taken as local time: 14:00 on a
                                    // UTC+2 machine becomes 12:00.
                                    _fileTimeCreated = DateTime.Parse(errorForCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                    if ((int)_destinationList.SharepointSiteVersion > 1)
                                    {
                                        _fileTimeCreated = _fileTimeCreated.ToUniversalTime();
                                    }
                                }
                                catch (Exception csdt)
                                {
                                    // Any parse failure lands here, including a null or empty
                                    // setting, since Parse throws for both. The message is built
                                    // and the date is reset to MinValue.
                                    särrorCreatedDates = XPlicaText.Metadata + _columnMappingSettings.MetadataSettings.FileCreatedDate + XPlicaText.SystemDateModeErrorHint + csdt.Message + XPlicaText.Divide + StringFormat.Quotes(errorForCreatedDate);
                                    _fileTimeCreated = DateTime.MinValue;
                                    isAlternative = false;
                                }
                                break;
                            }
                        case SystemDateUpdateOptions.ExternalColumn:
                            {
                                _fileTimeCreated = DateTime.MinValue;
                                // External column mode needs a metadata row for this item and a
                                // column in _metadataTable named by the FileCreatedDate setting.
                                // If either is missing, a message is set without any exception,
                                // and the date stays at MinValue.
                                if (this._metadataRow != null)
                                {
                                    if (this._metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.FileCreatedDate))
                                    {
                                        errorForCreatedDate = _metadataRow[_columnMappingSettings.MetadataSettings.FileCreatedDate].ToString();
                                        // The expected pattern is the lookup's date format and
                                        // time format joined by XPlicaText.Divide. The same
                                        // pattern serves the modified date further down.
                                        string dateFormat = _taskSettings.Lookup.DateFormat + XPlicaText.Divide + _taskSettings.Lookup.TimeFormat;
                                        try
                                        {
                                            // Current-culture Parse is used only when the whole
                                            // joined pattern trims to nothing. Otherwise
                                            // ParseExact requires the cell text to match the
                                            // trimmed pattern exactly under invariant culture and
                                            // throws a FormatException on any difference, which
                                            // the catch turns into a message.
                                            if (dateFormat.Trim() == "")
                                            {
                                                _fileTimeCreated = DateTime.Parse(errorForCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                            }
                                            else
                                            {
                                                _fileTimeCreated = DateTime.ParseExact(errorForCreatedDate, dateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                            }

                                            // The UTC rule is the same as in the Specified case:
                                            // convert only for site versions above 1, after a
                                            // successful parse.
                                            if ((int)_destinationList.SharepointSiteVersion > 1)
                                            {
                                                _fileTimeCreated = _fileTimeCreated.ToUniversalTime();
                                            }
                                        }
                                        catch (Exception csdt)
                                        {
                                            särrorCreatedDates = XPlicaText.Metadata + _columnMappingSettings.MetadataSettings.FileCreatedDate + XPlicaText.SystemDateModeErrorHint + csdt.Message + XPlicaText.Divide + StringFormat.Quotes(errorForCreatedDate);
                                            _fileTimeCreated = DateTime.MinValue;
                                            isAlternative = false;
                                        }
                                    }
                                    else
                                    {
                                        särrorCreatedDates = XPlicaText.TheField + _columnMappingSettings.MetadataSettings.FileCreatedDate + XPlicaText.NoInTheInputXMLFile;
                                    }
                                }
                                else
                                {
                                    särrorCreatedDates = XPlicaText.TheInputFileDontHaveMetadataFile;
                                }

                                break;
                            }
                    }
                    // Any message from the switch starts the fallback. A fallback is tried only
                    // when a column mapping template is set; without one, isAlternative stays
                    // false and the original message becomes an error.
                    if (särrorCreatedDates != string.Empty)
                    {
                        if (_columnMappingSettings != null)
                        {
                            if (_taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                            {
                                // The alternate created date is parsed unless it equals
                                // XPlicaText.NoValue, compared ignoring case.
                                if (!string.Equals(_columnMappingSettings.MetadataSettings.AlternateFileCreatedDate, XPlicaText.NoValue, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    try
                                    {
                                        // The alternate is parsed with the current culture and
                                        // converted to UTC above site version 1, just like a
                                        // configured date. On success, the message is rewritten as
                                        // a note naming the alternate value, so it no longer
                                        // counts as an error.
                                        _fileTimeCreated = DateTime.Parse(_columnMappingSettings.MetadataSettings.AlternateFileCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                        if ((int)_destinationList.SharepointSiteVersion > 1)
                                        {
                                            _fileTimeCreated = _fileTimeCreated.ToUniversalTime();
                                        }
                                        isAlternative = true;
                                        särrorCreatedDates = XPlicaText.SetAlternative + _columnMappingSettings.MetadataSettings.AlternateFileCreatedDate + XPlicaText.ValueForFileCreatedDate;
                                    }
                                    catch (Exception csdt)
                                    {
                                        // A failed alternate keeps the error path: isAlternative
                                        // is false, and the message now reports the alternate's
                                        // exception instead of the first failure.
                                        isAlternative = false;
                                        särrorCreatedDates = XPlicaText.Alternate + csdt.Message + XPlicaText.Metadata + _columnMappingSettings.MetadataSettings.AlternateFileCreatedDate + XPlicaText.GetCurrentValue;
                                    }
                                }
                                else
                                {
                                    // With no alternate configured, the outcome is accepted and
                                    // the message names the current local time. _fileTimeCreated
                                    // itself is not assigned here and keeps the value the switch
                                    // left.
                                    isAlternative = true;
                                    särrorCreatedDates = XPlicaText.SetAlternative + DateTime.Now.ToString() + XPlicaText.ValueForFileCreatedDate;
                                }
                            }
                        }
                        // An accepted fallback stores the message as a note and clears the error
                        // flag. Otherwise the flag is raised and the message is stored through
                        // AppendActionString under the created-date title.
                        if (särrorCreatedDates != string.Empty)
                        {
                            if (isAlternative)
                            {
                                _isCreatedDateError = false;
                                _createdDateErrorDescription = särrorCreatedDates;
                            }
                            else
                            {
                                _isCreatedDateError = true;
                                _createdDateErrorDescription = AppendActionString(XPlicaText.FileCreatedDateTitle, särrorCreatedDates);
                            }
                        }
                    }
                }
            }
            else
            {
                // This branch is reached only when the status check failed and the site version
                // casts to 1 or below. The status text becomes the created-date error.
                _isCreatedDateError = true;
                _createdDateErrorDescription = AppendActionString(XPlicaText.FileCreatedDateTitle, serviceStatusErrorDate);
            }
            // To check Editor and Modified Service's Status
            serviceStatusErrorDate = CheckServiceStatusForSystemDate(true, false);
            // Unlike the created date, any non-empty status here blocks the modified date,
            // whatever the site version.
            if (serviceStatusErrorDate == "")
            {
                if (_columnMappingSettings.MetadataSettings.ImportFileModifiedDate == true)
                {
                    string errorForModifiedDate = "";
                    string modifiedDateErrorMessage = "";
                    // isAlternative is reset so that the created-date outcome cannot decide how
                    // the modified-date message is stored.
                    isAlternative = false;
                    switch (_columnMappingSettings.MetadataSettings.FileModifiedDateOptions)
                    {
                        case SystemDateUpdateOptions.NotApplicable:
                            {
                                _fileTimeLastModified = DateTime.MinValue;
                                break;
                            }
                        case SystemDateUpdateOptions.SharePointColumn:
                            {
                                FieldInfoEntity buildIn2 = null;
                                // An entry with no arguments is logged before the lookup, and a
                                // second entry with the item id, field name and parsed value after
                                // it. The item parameter is used only for that log. If
                                // XPlicaText.ModifiedFilename has no mapping, the else branch
                                // relabels the ticks of _fileTimeLastModified as UTC and logs that
                                // value.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaText.SystemDateCategory, XPlicaText.SystemDateModifiedTitle, new object[] { });
                                if (_listCache.MappedSystemFields.TryGetValue(XPlicaText.ModifiedFilename, out buildIn2))
                                {
                                    if (buildIn2 != null)
                                    {
                                        if (_propertiesTable[RpcText.GetRpcInternalName(buildIn2.FieldName)] != null)
                                        {
                                            try
                                            {
                                                // As for the created date, the value goes into
                                                // _fileTimeLastModifiedUtc with no UTC conversion,
                                                // and a failed TryParse leaves MinValue without
                                                // setting a message.
                                                DateTime.TryParse(_propertiesTable[RpcText.GetRpcInternalName(buildIn2.FieldName)].ToString(), out _fileTimeLastModifiedUtc);
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaText.SystemDateCategory, XPlicaText.SystemDateModifiedTitle, new object[] { item.Id, buildIn2.InternalName, _fileTimeLastModifiedUtc });
                                            }
                                            catch (Exception csdt)
                                            {
                                                modifiedDateErrorMessage = XPlicaText.Metadata + _columnMappingSettings.MetadataSettings.FileModifiedDate + XPlicaText.SystemDateModeErrorHint + csdt.Message + XPlicaText.Divide + StringFormat.Quotes(errorForModifiedDate);
                                                _fileTimeLastModified = DateTime.MinValue;
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaText.SystemDateCategory, XPlicaText.SystemDateModifiedError, new object[] { });
                                                isAlternative = false;
                                            }
                                        }
                                    }
                                }
                                else { _fileTimeLastModifiedUtc = new DateTime(_fileTimeLastModified.Ticks, DateTimeKind.Utc); ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaText.SystemDateCategory, XPlicaText.SystemDateModifiedCreatedWMessage, new object[] { _fileTimeLastModifiedUtc }); }
                                break;
                            }
                        case SystemDateUpdateOptions.Specified:
                            {
                                // Specified mirrors the created-date case: reset to MinValue,
                                // parse with the current culture, convert to UTC above site
                                // version 1, and on any exception record a message naming the
                                // setting and the quoted input.
                                _fileTimeLastModified = DateTime.MinValue;
                                errorForModifiedDate = _columnMappingSettings.MetadataSettings.FileModifiedDate;
                                try
                                {
                                    _fileTimeLastModified = DateTime.Parse(errorForModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                    if ((int)_destinationList.SharepointSiteVersion > 1)
                                    {
                                        _fileTimeLastModified = _fileTimeLastModified.ToUniversalTime();
                                    }
                                }
                                catch (Exception csdt)
                                {
                                    modifiedDateErrorMessage = XPlicaText.Metadata + _columnMappingSettings.MetadataSettings.FileModifiedDate + XPlicaText.SystemDateModeErrorHint + csdt.Message + XPlicaText.Divide + StringFormat.Quotes(errorForModifiedDate);
                                    _fileTimeLastModified = DateTime.MinValue;
                                    isAlternative = false;
                                }
                                break;
                            }
                        case SystemDateUpdateOptions.ExternalColumn:
                            {
                                _fileTimeLastModified = DateTime.MinValue;
                                // External column mode again needs both a metadata row and a
                                // column named by the FileModifiedDate setting. Parsing follows
                                // the same pattern rule as the created date, since the two dates
                                // share one date and time format.
                                if (this._metadataRow != null)
                                {
                                    if (this._metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.FileModifiedDate))
                                    {
                                        errorForModifiedDate = _metadataRow[_columnMappingSettings.MetadataSettings.FileModifiedDate].ToString();
                                        string dateFormat = _taskSettings.Lookup.DateFormat + XPlicaText.Divide + _taskSettings.Lookup.TimeFormat;
                                        try
                                        {
                                            if (dateFormat.Trim() == "")
                                            {
                                                _fileTimeLastModified = DateTime.Parse(errorForModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                            }
                                            else
                                            {
                                                _fileTimeLastModified = DateTime.ParseExact(errorForModifiedDate, dateFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                            }

                                            if ((int)_destinationList.SharepointSiteVersion > 1)
                                            {
                                                _fileTimeLastModified = _fileTimeLastModified.ToUniversalTime();
                                            }
                                        }
                                        catch (Exception csdt)
                                        {
                                            modifiedDateErrorMessage = XPlicaText.Metadata + _columnMappingSettings.MetadataSettings.FileModifiedDate + XPlicaText.SystemDateModeErrorHint + csdt.Message + XPlicaText.Divide + StringFormat.Quotes(errorForModifiedDate);
                                            _fileTimeLastModified = DateTime.MinValue;
                                            isAlternative = false;
                                        }
                                    }
                                    else
                                    {
                                        modifiedDateErrorMessage = XPlicaText.TheField + _columnMappingSettings.MetadataSettings.FileModifiedDate + XPlicaText.NoInTheInputXMLFile;
                                    }
                                }
                                else
                                {
                                    modifiedDateErrorMessage = XPlicaText.TheInputFileDontHaveMetadataFile;
                                }

                                break;
                            }
                    }
                    // The three fallback conditions of the created-date code are merged into one
                    // test here. The effect is the same: without a template, the message stays an
                    // error.
                    if (!string.IsNullOrEmpty(modifiedDateErrorMessage) && _columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaText.SystemDateCategory, XPlicaText.SystemDateModifiedAlternate, new object[] { });
                        // The alternate modified date is skipped only when it equals
                        // XPlicaText.NoValue, ignoring case. Otherwise it is parsed and converted
                        // like a configured date.
                        if (!string.Equals(_columnMappingSettings.MetadataSettings.AlternateFileModifiedDate, XPlicaText.NoValue, StringComparison.InvariantCultureIgnoreCase))
                        {
                            try
                            {
                                _fileTimeLastModified = DateTime.Parse(_columnMappingSettings.MetadataSettings.AlternateFileModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                if ((int)_destinationList.SharepointSiteVersion > 1)
                                {
                                    _fileTimeLastModified = _fileTimeLastModified.ToUniversalTime();
                                }
                                isAlternative = true;
                                modifiedDateErrorMessage = XPlicaText.SetAlternative + _columnMappingSettings.MetadataSettings.AlternateFileModifiedDate + XPlicaText.ValueForFileModifiedDate;
                            }
                            catch (Exception csdt)
                            {
                                isAlternative = false;
                                // If the alternate also fails, the message reports the alternate's
                                // exception and the outcome remains an error.
                                modifiedDateErrorMessage = XPlicaText.Alternate + csdt.Message + XPlicaText.Metadata + _columnMappingSettings.MetadataSettings.AlternateFileModifiedDate + XPlicaText.GetCurrentValue;
                            }
                        }
                        else
                        {
                            // With no alternate, the note names the current time with the
                            // SetAlternativeCurrentDate suffix. _fileTimeLastModified is not
                            // assigned here.
                            isAlternative = true;
                            modifiedDateErrorMessage = XPlicaText.SetAlternative + DateTime.Now.ToString() + XPlicaText.SetAlternativeCurrentDate;
                        }
                    }
                    // The message is stored as a note with the flag cleared, or as an error under
                    // the modified-date title, following the created-date rule.
                    if (modifiedDateErrorMessage != string.Empty)
                    {
                        if (isAlternative)
                        {
                            _isModifiedDateError = false;
                            _modifiedDateErrorDescription = modifiedDateErrorMessage;
                        }
                        else
                        {
                            _isModifiedDateError = true;
                            _modifiedDateErrorDescription = AppendActionString(XPlicaText.FileModifiedDateeTitle, modifiedDateErrorMessage);
                        }
                    }
                }
            }
            else
            {
                // A failed status check always ends as a modified-date error carrying the status
                // text.
                _isModifiedDateError = true;
                _modifiedDateErrorDescription = AppendActionString(XPlicaText.FileModifiedDateeTitle, serviceStatusErrorDate);
            }
        }

        /// <summary>
        /// ///Setting System Users
        /// </summary>
        private void SetSystemUsers()
        {
            // To check User Profile's Service Status
            string serviceStatusErrorSU = "";
            // emailForCreated carries the mapped user id into the log entry and into
            // GetSystemUserMessage. It starts as XPlicaText.NoEmailAddress and is reset before the
            // modified-by part reuses it.
            string emailForCreated = XPlicaText.NoEmailAddress;
            bool isAlternativeSMU = false;
            // All four user error fields are cleared at the start, so a call that skips a user
            // leaves no error from an earlier item. SetSystemDates does not clear its own flags
            // this way.
            _isCreatedByError = false;
            _isModifiedByError = false;
            _createdByErrorDescription = "";
            _modifiedByErrorDescription = "";
            // The created-by check passes (true, true) and the modified-by check passes (true,
            // false). As with dates, only an empty string lets the user be processed.
            serviceStatusErrorSU = CheckServiceStatusForSystemUser(true, true);
            if (serviceStatusErrorSU == "")
            {
                // Users are handled unless DocType returns 102 and the destination is not the
                // root. With that combination the block is skipped silently and no message is set.
                if (_destinationList.DocType() != 102 || _destinationList.IsRoot())
                {
                    if (_columnMappingSettings.MetadataSettings.ImportFileCreatedBy == true)
                    {
                        string särErrorMessage = "";
                        switch (_columnMappingSettings.MetadataSettings.FileCreatedByOptions)
                        {
                            case SystemUserUpdateOptions.NotApplicable:
                                {
                                    // NotApplicable clears the name but leaves _fileCreatedById as
                                    // it was and emailForCreated at NoEmailAddress.
                                    _fileCreatedBy = "";
                                    break;
                                }
                            case SystemUserUpdateOptions.SharePointColumn:
                                {
                                    FieldInfoEntity buildIn3 = null;
                                    // A mapped created-by field passes the property value to
                                    // GetSystemUserMapping with false as the second argument. When
                                    // the key is missing, the source item's creator id is mapped
                                    // with true instead, after the display name passed as the
                                    // third argument is trimmed.
                                    if (_listCache.MappedSystemFields.TryGetValue(XPlicaText.CreatedBy, out buildIn3))
                                    {
                                        if (buildIn3 != null)
                                        {
                                            if (_propertiesTable[RpcText.GetRpcInternalName(buildIn3.FieldName)] != null)
                                            {
                                                _fileCreatedById = GetSystemUserMapping(_propertiesTable[RpcText.GetRpcInternalName(buildIn3.FieldName)].ToString(), false, _fileCreatedBy);
                                                emailForCreated = _fileCreatedById;
                                            }
                                            // emailForCreated takes _fileCreatedById even when the
                                            // property is null, so in that case it holds whatever
                                            // id the field already had.
                                            emailForCreated = _fileCreatedById;
                                        }
                                    }
                                    else
                                    {
                                        _fileCreatedBy = _fileCreatedBy.Trim();
                                        _fileCreatedById = GetSystemUserMapping(_sourceFileCreatedById, true, _fileCreatedBy);
                                        emailForCreated = _fileCreatedById;
                                    }
                                    break;
                                }
                            case SystemUserUpdateOptions.Specified:
                                {
                                    // Specified uses the configured name both as the value to map
                                    // and as the display name.
                                    _fileCreatedBy = _columnMappingSettings.MetadataSettings.FileCreatedBy;
                                    _fileCreatedById = GetSystemUserMapping(_fileCreatedBy, false, _fileCreatedBy);
                                    emailForCreated = _fileCreatedById;
                                    break;
                                }
                            case SystemUserUpdateOptions.ExternalColumn:
                                {
                                    // External column mode reads the name from the metadata row
                                    // column named by the FileCreatedBy setting. A missing column
                                    // or a missing row gives a message, and no user is mapped.
                                    if (this._metadataRow != null)
                                    {
                                        if (this._metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.FileCreatedBy))
                                        {
                                            _fileCreatedBy = _metadataRow[_columnMappingSettings.MetadataSettings.FileCreatedBy].ToString();
                                            _fileCreatedById = GetSystemUserMapping(_fileCreatedBy, false, _fileCreatedBy);
                                            emailForCreated = _fileCreatedById;
                                        }
                                        else
                                        {
                                            särErrorMessage = XPlicaText.TheField + _columnMappingSettings.MetadataSettings.FileCreatedBy + XPlicaText.NoInTheInputXMLFile;
                                        }
                                    }
                                    else
                                    {
                                        särErrorMessage = XPlicaText.NoMetadataFile;
                                    }
                                    break;
                                }
                        }

                        // GetSystemUserMessage's text is appended to any message from the switch.
                        // If both are empty, the user counts as set and the fallback is skipped.
                        särErrorMessage += GetSystemUserMessage(XPlicaText.CreatedBy, _fileCreatedBy, emailForCreated);
                        // Every created-by outcome is logged with its message, name and mapped id
                        // before any fallback changes them.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaText.SystemUser, XPlicaText.SetAlternativeSystemUserFor, new object[] { XPlicaText.CreatedByUser, särErrorMessage, _fileCreatedBy, emailForCreated });
                        if (särErrorMessage != string.Empty)
                        {
                            if (_columnMappingSettings != null)
                            {
                                if (_taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                                {
                                    // For the FileCreatedBy alternate type, the configured account
                                    // is looked up in the destination list by account id. The
                                    // result overwrites _fileCreatedById even when it equals
                                    // UserDeletedMessage or NoUser; in that case the alternate is
                                    // rejected and the earlier message stays an error.
                                    if (_columnMappingSettings.MetadataSettings.AlternateFileCreatedByType == AlternatevlaueType.FileCreatedBy)
                                    {
                                        string error = string.Empty;
                                        _fileCreatedById = _destinationList.GetUserId(_columnMappingSettings.MetadataSettings.AlternateFileCreatedBy, UserIDQueryType.AccountID, ref error);
                                        if (_fileCreatedById == XPlicaText.UserDeletedMessage || _fileCreatedById == XPlicaText.NoUser)
                                        {
                                            isAlternativeSMU = false;
                                        }
                                        else
                                        {
                                            särErrorMessage = XPlicaText.SetAlternative + _columnMappingSettings.MetadataSettings.AlternateFileCreatedBy + XPlicaText.ValueForFileCreatedBy;
                                            isAlternativeSMU = true;
                                        }
                                    }
                                    else
                                    {
                                        // Any other alternate type is accepted without a lookup.
                                        // The note names _destinationDomainUserName, and
                                        // _fileCreatedById keeps the value mapped above.
                                        isAlternativeSMU = true;
                                        särErrorMessage = XPlicaText.SetAlternative + _destinationDomainUserName + XPlicaText.ValueForFileCreatedBy;
                                    }
                                }
                            }
                            if (särErrorMessage != string.Empty)
                            {
                                // An accepted alternate stores the note and leaves
                                // _isCreatedByError false from the reset. Otherwise both the
                                // created-by and the metadata error flags are raised.
                                if (isAlternativeSMU)
                                {
                                    _createdByErrorDescription = särErrorMessage;
                                }
                                else
                                {
                                    _isCreatedByError = true;
                                    _isMetadataError = true;
                                    _createdByErrorDescription = AppendActionString(XPlicaText.FileCreatedByAttribute, särErrorMessage);
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                _isCreatedByError = true;
                // A failed created-by status check becomes the created-by error, but
                // _isMetadataError is not raised here.
                _createdByErrorDescription = AppendActionString(XPlicaText.FileCreatedByAttribute, serviceStatusErrorSU);
            }
            serviceStatusErrorSU = "";
            // The modified-by part repeats the created-by flow with its own status check. Its
            // result is independent of the created-by outcome, because isAlternativeSMU and
            // emailForCreated are reset below.
            serviceStatusErrorSU = CheckServiceStatusForSystemUser(true, false);
            if (serviceStatusErrorSU == "")
            {
                if (_destinationList.DocType() != 102 || _destinationList.IsRoot())
                {
                    if (_columnMappingSettings.MetadataSettings.ImportFileModifiedBy == true)
                    {
                        string errorFileModifiedBy = "";
                        isAlternativeSMU = false;
                        emailForCreated = XPlicaText.NoEmailAddress;
                        switch (_columnMappingSettings.MetadataSettings.FileModifiedByOptions)
                        {

                            case SystemUserUpdateOptions.NotApplicable:
                                {
                                    // NotApplicable clears only the name, leaving
                                    // _fileModifiedById unchanged.
                                    _fileModifiedBy = "";
                                    break;
                                }

                            case SystemUserUpdateOptions.SharePointColumn:
                                {
                                    FieldInfoEntity buildIn4 = null;
                                    // The mapped modified-by field is handled as for created-by.
                                    // When the key is missing, _SourceFileModifiedById is mapped
                                    // with true after trimming _fileModifiedBy.
                                    if (_listCache.MappedSystemFields.TryGetValue(XPlicaText.ModifiedBy, out buildIn4))
                                    {
                                        if (buildIn4 != null)
                                        {
                                            if (_propertiesTable[RpcText.GetRpcInternalName(buildIn4.FieldName)] != null)
                                            {
                                                _fileModifiedById = GetSystemUserMapping(_propertiesTable[RpcText.GetRpcInternalName(buildIn4.FieldName)].ToString(), false, _fileModifiedBy);
                                                emailForCreated = _fileModifiedById;
                                            }
                                            emailForCreated = _fileModifiedById;
                                        }
                                    }
                                    else
                                    {
                                        _fileModifiedBy = _fileModifiedBy.Trim();
                                        _fileModifiedById = GetSystemUserMapping(_SourceFileModifiedById, true, _fileModifiedBy);
                                        emailForCreated = _fileModifiedById;
                                    }
                                    break;

                                }
                            case SystemUserUpdateOptions.Specified:
                                {
                                    // Specified and ExternalColumn take the modifier name from the
                                    // setting or from the metadata row column, and map it the same
                                    // way as the creator.
                                    _fileModifiedBy = _columnMappingSettings.MetadataSettings.FileModifiedBy;
                                    _fileModifiedById = GetSystemUserMapping(_fileModifiedBy, false, _fileModifiedBy);
                                    emailForCreated = _fileModifiedById;
                                    break;
                                }
                            case SystemUserUpdateOptions.ExternalColumn:
                                {
                                    if (this._metadataRow != null)
                                    {
                                        if (this._metadataTable.Columns.Contains(_columnMappingSettings.MetadataSettings.FileModifiedBy))
                                        {
                                            _fileModifiedBy = _metadataRow[_columnMappingSettings.MetadataSettings.FileModifiedBy].ToString();
                                            _fileModifiedById = GetSystemUserMapping(_fileModifiedBy, false, _fileModifiedBy);
                                            emailForCreated = _fileModifiedById;
                                        }
                                        else
                                        {
                                            errorFileModifiedBy = XPlicaText.TheField + _columnMappingSettings.MetadataSettings.FileModifiedBy + XPlicaText.NoInTheInputXMLFile;
                                        }
                                    }
                                    else
                                    {
                                        errorFileModifiedBy = XPlicaText.NoMetadataFile;
                                    }

                                    break;
                                }
                        }
                        // The user message is appended and logged exactly as for created-by, so an
                        // empty combined text skips the fallback.
                        errorFileModifiedBy += GetSystemUserMessage(XPlicaText.ModifiedBy, _fileModifiedBy, emailForCreated);
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaText.SystemUser, XPlicaText.SetAlternativeSystemUserFor, new object[] { XPlicaText.ModifiedByUser, errorFileModifiedBy, _fileModifiedBy, emailForCreated });
                        if (errorFileModifiedBy != string.Empty)
                        {
                            if (_columnMappingSettings != null)
                            {
                                if (_taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                                {
                                    if (_columnMappingSettings.MetadataSettings.AlternateFileModifiedByType == AlternatevlaueType.FileModifiedBy)
                                    {
                                        string error2 = string.Empty;
                                        // The alternate account lookup also overwrites
                                        // _fileModifiedById, and UserDeletedMessage or NoUser
                                        // rejects it.
                                        _fileModifiedById = _destinationList.GetUserId(_columnMappingSettings.MetadataSettings.AlternateFileModifiedBy, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.AccountID, ref error2);
                                        if (_fileModifiedById == XPlicaText.UserDeletedMessage || _fileModifiedById == XPlicaText.NoUser)
                                        {
                                            isAlternativeSMU = false;
                                        }
                                        else
                                        {
                                            errorFileModifiedBy = XPlicaText.SetAlternative + _columnMappingSettings.MetadataSettings.AlternateFileModifiedBy + XPlicaText.ValueForFileModifiedBy;
                                            isAlternativeSMU = true;
                                        }
                                    }
                                    else
                                    {
                                        // Other alternate types are accepted with a note naming
                                        // _destinationDomainUserName and the
                                        // ValueForFileModifiedByDefault suffix.
                                        errorFileModifiedBy = XPlicaText.SetAlternative + _destinationDomainUserName + XPlicaText.ValueForFileModifiedByDefault;
                                        isAlternativeSMU = true;
                                    }
                                }
                            }
                            if (errorFileModifiedBy != string.Empty)
                            {
                                // Each branch returns directly because this is the method's last
                                // step. A rejected outcome raises only _isModifiedByError, not
                                // _isMetadataError as the created-by error does.
                                if (isAlternativeSMU)
                                {
                                    _isModifiedByError = false;
                                    _modifiedByErrorDescription = errorFileModifiedBy;
                                    return;
                                }
                                _isModifiedByError = true;
                                _modifiedByErrorDescription = AppendActionString(XPlicaText.FileModifiedByAttribute, errorFileModifiedBy);
                                return;
                            }
                        }
                    }
                    return;
                }
            }
            else
            {
                // A failed modified-by status check stores the status text as the modified-by
                // error and raises its flag.
                _modifiedByErrorDescription = AppendActionString(XPlicaText.FileModifiedByAttribute, serviceStatusErrorSU);
                _isModifiedByError = true;
            }
        }
    }
}
