/*
 * Works out which column ties a source list item or file to its migrated copy, and reads that
 * column's value in a form that can be compared on the destination. PrepareReferenceSettings fills
 * _defaultReferenceValues from a template. AssociateReferenceColumnForListType matches the source
 * list against those rows and sets _sourceReferenceColumnName. GetSourceAssociateReferenceField
 * and GetDestinationAssociateReferenceField then pick the field objects, and GetReferenceValue
 * converts the item's or file's value by field type. Results pass through shared instance fields
 * rather than return values, so the list-item GetReferenceValue depends on _sourceReferenceField
 * already being set. Two properties combine task and product settings into effective write-stream
 * buffering values, and failures are logged and swallowed throughout.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Web;
using System.Linq;
using Pelvera.Windows.Application.Logging;
using System.Data;
using Pelvera.XPlica.Exporting.Model;
using System.Windows.Forms;
using Pelvera.SharePoint.Remoting;
using System.Globalization;
using Pelvera.Windows.Application.Text;
using Pelvera.DMS;
using Pelvera.XPlica;
using Pelvera.SharePoint.Remoting.RequestManagement;
using ListDataService15 = Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Copies the source item's attachments onto _targetItem only when the task's attachment
        /// option is MigrateFromSharePoint; any other option does nothing. _targetItem must already
        /// refer to the destination item. Exceptions are logged and not rethrown, so a failed
        /// attachment export does not stop the item's migration.
        /// </summary>
        private void MigrateAttachments(ListDataService15.SPListItem sourceItem)
        {
            try
            {
                if (_taskSettings.AttachmentSettings.AttachmentOption == MigrateAttachmentOptions.MigrateFromSharePoint)
                {
                    ExportAttachments(sourceItem, _targetItem);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelGetSourceItemAttachmentFunctionFailed, ex.Message);
            }
        }
        /// <summary>
        /// For import tasks, loads reference settings from an XML file into _referenceSettingsSet
        /// and keeps its first table as _referenceSettingsTable. Other task types change nothing.
        /// If the XML yields no tables, _referenceSettingsTable keeps whatever value it had before
        /// the call.
        /// </summary>
        private void ReadSpecificReferenceSettings(string referenceSettingsFileName)
                {
                    try
                    {
                                if (_taskSettings.TaskType == TaskTypes.Import)
                            {
                                if (File.Exists(referenceSettingsFileName))
                                {
                                    // A new DataSet is created on each read, so tables from an
                                    // earlier file are not merged with this one.
                                    _referenceSettingsSet = new DataSet();
                                    _referenceSettingsSet.ReadXml(referenceSettingsFileName);
                                    if (_referenceSettingsSet.Tables.Count > 0)
                                    {
                                        _referenceSettingsTable = _referenceSettingsSet.Tables[0];
                                    }
                                }
                                else
                                {
                                    _actionStatus = PVCI.Properties.Resources.statusNoSettingsFound;
                                    // A missing file is reported through _actionStatus and
                                    // _actionResult instead of an exception; the method itself
                                    // returns nothing.
                                    _actionResult = -100;
                                }
                            }
                    }
                    catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelReadSpecificReferenceSettingsFunctionFailed, ex.Message);
                    }
                }
        /// <summary>
        /// Fills _defaultReferenceMappings and _defaultReferenceValues only when the task uses the
        /// default template; any other option leaves both unchanged. The method returns true even
        /// when loading throws, because the exception is only logged. Callers must therefore
        /// inspect _defaultReferenceValues, not the return value, to learn whether rows were
        /// loaded.
        /// </summary>
        private bool PrepareReferenceSettings()
        {
            try
            {
                ReferenceColumnOption referenceColumnOption = _taskSettings.ItemOptions.ReferenceColumnOption;
                if (referenceColumnOption == ReferenceColumnOption.UseDefaultTemplate)
                {
                    _defaultReferenceMappings = new DefaultReferenceMapping(false);
                    _defaultReferenceValues = _defaultReferenceMappings.Mappings(_taskSettings.ItemOptions.ReferenceTemplateName);
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelReadSpecificReferenceSettingsFunctionFailed, ex.Message);
            }
            return true;
        }
        /// <summary>
        /// Picks the source reference column name from the default template rows. Rows are tried in
        /// order: list name, file URLs in the list, the list's ReferenceName, and finally the list
        /// template type. The two result fields are reset first so a name from a previous list
        /// cannot carry over. With no default rows, nothing matches and the empty-name remark is
        /// set.
        /// </summary>
        private void AssociateReferenceColumnForListType(int listTemplateID)
        {
            _sourceReferenceColumnName = string.Empty;
            _isNoReferenceColumnFound = true;
            // Converting to the enum lets the template name be compared as text; ToString gives
            // the member name for a defined ID and the plain digits otherwise.
            SPListTemplateType listTemplate = (SPListTemplateType)listTemplateID;
            string hostListTemplate = "";

            try
            {
                if (_defaultReferenceValues != null && _defaultReferenceValues.Length != 0)
                {
                    foreach (DataRow referenceRow in _defaultReferenceValues)
                    {
                        // Stored list names are URL-decoded and stripped of trailing slashes, so a
                        // cell holding "My%20List/" matches a list named "My List"; the raw cell
                        // is also compared in case the name itself contains encoded characters.
                        string defaultList = (HttpUtility.UrlDecode(referenceRow[Constants.COLUMN_DEFAULT_TEMPLATE_DEFAULT_LIST].ToString()));
                        defaultList = defaultList.TrimEnd(new char[] { '/' });
                        // This loop has no break, so when several rows match by name the last one
                        // wins; later fallbacks take the first match instead.
                        if (string.Equals(defaultList, _sourceList.SPListName, StringComparison.InvariantCultureIgnoreCase) || string.Equals(referenceRow[Constants.COLUMN_DEFAULT_TEMPLATE_DEFAULT_LIST].ToString(), _sourceList.SPListName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            _isNoReferenceColumnFound = false;
                            _sourceReferenceColumnName = referenceRow[Constants.COLUMN_DEFAULT_TEMPLATE_SOURCE_REFERENCE_COLUMN_NAME].ToString();
                        }
                        // The file check runs only while no row has matched. It compares the
                        // decoded cell with the files collection's Url, a slash and the file's
                        // Url; for example "Lib" and "a.docx" give "Lib/a.docx".
                        if (_isNoReferenceColumnFound && _sourceList.SPFiles != null)
                        {
                            foreach (ListDataService15.SPFile _sourcelist in _sourceList.SPFiles)
                            {
                                if (string.Equals(defaultList, _sourceList.SPFiles.Url + "/" + _sourcelist.Url, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    _isNoReferenceColumnFound = false;
                                    _sourceReferenceColumnName = referenceRow[Constants.COLUMN_DEFAULT_TEMPLATE_SOURCE_REFERENCE_COLUMN_NAME].ToString();
                                }
                            }
                        }
                    }
                    // Second fallback: compares the raw, undecoded cell with the list's
                    // ReferenceName and takes the first matching row.
                    if (_isNoReferenceColumnFound)
                    {
                        var reference = from row in _defaultReferenceValues.AsEnumerable()
                                        where (string.Equals(row[Constants.COLUMN_DEFAULT_TEMPLATE_DEFAULT_LIST].ToString(), _sourceList.ReferenceName, StringComparison.InvariantCultureIgnoreCase))
                                        select row;
                        if (reference.Any())
                        {
                            _isNoReferenceColumnFound = false;
                            _sourceReferenceColumnName = reference.First()[Constants.COLUMN_DEFAULT_TEMPLATE_SOURCE_REFERENCE_COLUMN_NAME].ToString();
                        }
                    }
                    // Last fallback, by list type. Constants.ITEM is removed from the stored value
                    // before comparing, and the first matching row ends the loop.
                    if (_isNoReferenceColumnFound)
                    {
                        foreach (DataRow referenceRow in _defaultReferenceValues)
                        {
                            // An empty cell becomes empty text, which only matches the template
                            // name if that name is also empty.
                            hostListTemplate = referenceRow[Constants.COLUMN_DEFAULT_TEMPLATE_DEFAULT_LIST] == DBNull.Value ? "" : referenceRow[Constants.COLUMN_DEFAULT_TEMPLATE_DEFAULT_LIST].ToString();
                            hostListTemplate = hostListTemplate.Replace(Constants.ITEM, "");

                            // Within one row, an exact template-name match is tried first. After
                            // that, a document-library prefix is accepted only for ID 100 and the
                            // SPFILE value only for ID 106.
                            if (string.Equals(hostListTemplate, listTemplate.ToString(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                _isNoReferenceColumnFound = false;
                                _sourceReferenceColumnName = referenceRow[Constants.COLUMN_DEFAULT_TEMPLATE_SOURCE_REFERENCE_COLUMN_NAME].ToString();
                                break;
                            }
                            else if (hostListTemplate.StartsWith(Constants.SPLIST_DOCUMENTLIBRARY, StringComparison.InvariantCultureIgnoreCase) && listTemplateID == 100)
                            {
                                _isNoReferenceColumnFound = false;
                                _sourceReferenceColumnName = referenceRow[Constants.COLUMN_DEFAULT_TEMPLATE_SOURCE_REFERENCE_COLUMN_NAME].ToString();
                                break;

                            }
                            else if (string.Equals(hostListTemplate, Constants.SPFILE, StringComparison.InvariantCultureIgnoreCase) && listTemplateID == 106)
                            {
                                _isNoReferenceColumnFound = false;
                                _sourceReferenceColumnName = referenceRow[Constants.COLUMN_DEFAULT_TEMPLATE_SOURCE_REFERENCE_COLUMN_NAME].ToString();
                                break;

                            }
                        }
                    }
                }
                // Reached both when no row matched and when no default rows were loaded. The
                // remark records the numeric template ID so the unmatched list type can be
                // identified, and the log entry carries the list's item count.
                if (string.IsNullOrEmpty(_sourceReferenceColumnName))
                {
                    _referenceColumnRemarks = PVCI.Properties.Resources.remarksNoReferenceColumnFound + "List type is " + _sourceList.SPTemplateID.ToString() + ".";
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelAssociateReferenceColumnForListTypeFunctionFailed, _actionRemarks, _sourceList.SPItemCount.ToString());
                }
            }
            catch(Exception _exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelAssociateReferenceColumnForListTypeFunctionFailed, _exception.Message);
            }
        }
        /// <summary>
        /// Reads the reference value of one list item into _sourceReferenceValue. The field is
        /// located by comparing display names with _sourceReferenceField, so that field must be set
        /// beforehand; if it is null, the exception path leaves an empty value. The value is then
        /// reshaped by type: user values map to a destination value, dates become
        /// DATEFORMAT_YEARMONTHDAY, Title text is cut at its last semicolon, and anything else is
        /// kept raw.
        /// </summary>
        private void GetReferenceValue(ListDataService15.SPListItem sourceItem, string fieldDisplayName)
        {
            
            // Cleared first so that a missing field or a failure yields an empty value instead of
            // the previous item's value.
            _sourceReferenceValue = "";
            string repairedUserValue = string.Empty;
            try
            {
                // Dates are parsed with the source web's regional culture so they are read as that
                // site writes them. An unknown culture name throws here, and the catch leaves the
                // value empty.
                CultureInfo cultureSource = new CultureInfo(_sourceList.SPWebRegionalCalenderName, false);
                if (_sourceList.SPFields != null && sourceItem != null)
                {
                    foreach (ListDataService15.SPField sourceField in _sourceList.SPFields)
                    {
                        // The text column named DESTINATIONLINKCOLUMNNAME is skipped even when its
                        // display name matches the reference field.
                        if (sourceField.DisplayName.Equals(Constants.DESTINATIONLINKCOLUMNNAME, StringComparison.InvariantCultureIgnoreCase) && sourceField.Type.Equals(Constants.SPFIELDTYPE_TEXT, StringComparison.InvariantCultureIgnoreCase))
                        {

                        }
                        else if (string.Compare(sourceField.DisplayName, _sourceReferenceField.DisplayName, StringComparison.InvariantCultureIgnoreCase) == 0)
                        {
                            // A value missing from the item makes ToString throw; the catch then
                            // leaves the value empty.
                            _sourceReferenceValue = sourceItem.Item[sourceField.InternalName].ToString();

                            if (sourceField.Type == Constants.SPFIELDTYPE_USER)
                            {
                                string repairedUserValueOutput1 = string.Empty;

                                // Keeps only the text after the first HASHILITER occurrence; for
                                // example, "5" + HASHILITER + "login" becomes "login".
                                if (_sourceReferenceValue.Contains(Constants.HASHILITER))
                                {
                                    _sourceReferenceValue = _sourceReferenceValue.Substring(_sourceReferenceValue.IndexOf(Constants.HASHILITER) + 1);
                                }
                                if (string.Equals(sourceField.Type, Constants.SPFIELDTYPE_USER, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    repairedUserValue = FetchRepairedUserValue(_sourceReferenceValue, sourceField, ref repairedUserValueOutput1); 
                                    // Any text in the second output of FetchRepairedUserValue
                                    // clears the value. That skips the destination lookup below
                                    // and returns empty; otherwise the repaired value replaces the
                                    // raw login.
                                    if (repairedUserValueOutput1 != string.Empty)
                                    {
                                        _sourceReferenceValue = "";
                                    } else
                                    {
                                        _sourceReferenceValue = repairedUserValue;
                                    }
                                }
                                if (string.IsNullOrEmpty(_sourceReferenceValue.Trim()))
                                {
                                    break;
                                }
                                else
                                {
                                    // Maps the source login to the destination's reference value.
                                    // An empty result keeps the login as the value, and every path
                                    // through the user branch ends the field loop.
                                    string resolvedDestinationReferenceColumnValue = _destinationList.ParentSite.GetDestinationReferenceColumnValue(_sourceReferenceValue, UserIDQueryType.SourceLogin, ref repairedUserValue);
                                    if (string.IsNullOrEmpty(resolvedDestinationReferenceColumnValue))
                                        break;
                                    _sourceReferenceValue = resolvedDestinationReferenceColumnValue;
                                    break;
                                }


                            }


                            else if (sourceField.Type == Constants.SPFIELDTYPE_DATE)
                            {
                                if (string.IsNullOrEmpty(_sourceReferenceValue))
                                {
                                    break;
                                }
                                else
                                {
                                    // Strips a trailing ":00" before parsing. For example,
                                    // "03/15/2021 14:30:00" becomes "03/15/2021 14:30", and both
                                    // parse to the same time.
                                    if (_sourceReferenceValue.EndsWith(":00"))
                                    {
                                        _sourceReferenceValue = _sourceReferenceValue.Substring(0, _sourceReferenceValue.LastIndexOf(":00"));
                                    }
                                    DateTime _sourceDateTime = DateTime.Parse(_sourceReferenceValue, cultureSource, DateTimeStyles.None);
                                    // A fixed year-month-day format makes the value independent of
                                    // the source site's culture.
                                    _sourceReferenceValue = _sourceDateTime.ToString(Constants.DATEFORMAT_YEARMONTHDAY);
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelGetReferenceValueForSourceListItemFunctionFailed, new object[] { _sourceReferenceField.DisplayName, _sourceReferenceValue });
                                    break;
                                }

                            }

                            else if (sourceField.DisplayName == Constants.SPCOLUMN_TITLE)
                            {
                                // Keeps the text before the last SEMICOLON. Text without one gives
                                // LastIndexOf of -1, Substring throws, and the catch leaves the
                                // value empty. User and date fields named Title take the earlier
                                // branches instead.
                                _sourceReferenceValue = _sourceReferenceValue.Substring(0, _sourceReferenceValue.LastIndexOf(Constants.SEMICOLON));
                                break;
                            }
                            else
                            {
                                // Other field types keep the raw text. Every branch breaks, so
                                // only the first field with a matching name is used.
                                break;
                            }
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                _sourceReferenceValue = "";
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelGetReferenceValueForSourceListItemFunctionFailed, ex.Message);
            }
        }
        /// <summary>
        /// File variant of the lookup, with these differences: the field is found by the trimmed
        /// fieldDisplayName, it is stored into _sourceReferenceField here, and the text link column
        /// is not skipped. User values go straight to the destination lookup by user name. Dates
        /// are parsed with Convert.ToDateTime, shifted by the destination's time zone bias and
        /// written as DATEFORMAT_EXPORT.
        /// </summary>
        private void GetReferenceValue(ListDataService15.SPFile sourceFile, string fieldDisplayName)
        {

            _sourceReferenceValue = "";
            string repairedUserValue = string.Empty;
            try
            {

                if (_sourceList.SPFields != null && sourceFile != null)
                {
                    foreach (ListDataService15.SPField sourceField in _sourceList.SPFields)
                    {
                        if (string.Compare(sourceField.DisplayName, fieldDisplayName.Trim(), StringComparison.InvariantCultureIgnoreCase) == 0)
                        {
                            _sourceReferenceField = sourceField;
                            _sourceReferenceValue = sourceFile.Item[sourceField.InternalName].ToString();
                            if (sourceField.Type == Constants.SPFIELDTYPE_USER)
                            {
                                if (_sourceReferenceValue.Contains(Constants.HASHILITER))
                                {
                                    _sourceReferenceValue = _sourceReferenceValue.Substring(_sourceReferenceValue.IndexOf(Constants.HASHILITER) + 1);
                                }
                                // An empty lookup result keeps the login text after the delimiter
                                // as the value.
                                repairedUserValue = _destinationList.ParentSite.GetDestinationReferenceColumnValue(_sourceReferenceValue, UserNameQueryType.SourceLogin);

                                if (string.IsNullOrEmpty(repairedUserValue))
                                    break;

                                _sourceReferenceValue = repairedUserValue;
                                break;
                            }


                            else if (sourceField.Type == Constants.SPFIELDTYPE_DATE)
                            {
                                if (string.IsNullOrEmpty(_sourceReferenceValue))
                                {
                                    break;
                                }
                                else
                                {
                                    if (_sourceReferenceValue.EndsWith(":00"))
                                    {
                                        _sourceReferenceValue = _sourceReferenceValue.Substring(0, _sourceReferenceValue.LastIndexOf(":00"));
                                    }
                                    // Convert.ToDateTime parses with the current thread culture,
                                    // not with the source web's culture used by the list-item
                                    // variant.
                                    DateTime _sourceDateTime = Convert.ToDateTime(_sourceReferenceValue.Trim());
                                    // Subtracts the destination bias; for example, a bias of 60
                                    // turns 10:00 into 09:00, and a negative bias moves the time
                                    // forward.
                                    _sourceDateTime = _sourceDateTime.AddMinutes(-_destinationList.TimeZoneBiasMinutes);
                                    _sourceReferenceValue = _sourceDateTime.ToString(Constants.DATEFORMAT_EXPORT);
                                    break;
                                }

                            }

                            else if (sourceField.DisplayName == Constants.SPCOLUMN_TITLE)
                            {
                                // Same cut as for list items: text without a semicolon throws, and
                                // the catch leaves the value empty.
                                _sourceReferenceValue = _sourceReferenceValue.Substring(0, _sourceReferenceValue.LastIndexOf(Constants.SEMICOLON));
                                break;
                            }
                            else
                            {
                                break;
                            }
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                _sourceReferenceValue = "";
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelGetReferenceValueForSourceListItemFunctionFailed, ex.Message);
            }
        }
        /// <summary>
        /// Sets _sourceReferenceField to the source field whose display name matches fieldName,
        /// skipping the text link column. The field is not cleared at the start, so when nothing
        /// matches, the previous field remains. On Online sites some requested names resolve to
        /// other fields. That check runs for each non-matching field as the loop goes, so an alias
        /// is taken at the first non-matching field, before any later exact match is reached.
        /// </summary>
        private void GetSourceAssociateReferenceField(string fieldName)
        {
            try
            {
                if (_sourceList.SPFields != null)
                {
                    foreach (ListDataService15.SPField _sourceField in _sourceList.SPFields)
                    {
                        if (_sourceField.DisplayName.Equals(Constants.DESTINATIONLINKCOLUMNNAME, StringComparison.InvariantCultureIgnoreCase) && _sourceField.Type.Equals(Constants.SPFIELDTYPE_TEXT, StringComparison.InvariantCultureIgnoreCase))
                        {

                        }
                        else if (string.Compare(_sourceField.DisplayName, fieldName, StringComparison.InvariantCultureIgnoreCase) == 0)
                        {
                            _sourceReferenceField = _sourceField;
                            break;
                        }
                        else
                        {
                            // Alias failures are logged with the requested name, and the loop
                            // moves on to the next field instead of stopping.
                            try
                            {
                                // Version information is fetched again for each non-matching field
                                // and for each of the three checks.
                                if (_sourceList.SPTemplateID == 108 && _sourceList.ParentSite.GetLatestSPOspVersionInfo().VersionFamily == SPVersionFamily.Online)
                                {
                                    
                                    if (string.Equals(fieldName, Constants.HFA110, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        _sourceReferenceField = _sourceList.SPFields.GetField(Constants.HFA110);
                                        break;
                                    }
                                    else if (string.Equals(fieldName, Constants.DESTINATIONLINKCOLUMNNAME, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        _sourceReferenceField = _sourceList.SPFields.GetField(Constants.DESTINATIONLINKCOLUMNNAME);
                                        break;
                                    }
                                    else if (string.Equals(fieldName, Constants.HFA115, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // A request for HFA115 resolves to the HFA117 field, not
                                        // to a field with the requested name.
                                        _sourceReferenceField = _sourceList.SPFields.GetField(Constants.HFA117);
                                        break;
                                    }

                                }
                                if (_sourceList.SPTemplateID == 106 && _sourceList.ParentSite.GetLatestSPOspVersionInfo().VersionFamily == SPVersionFamily.Online)
                                {
                                    if (string.Equals(fieldName, Constants.SPCOLUMN_ASSOCIATEDDOCUMENTLIBRARYFIELDNAME, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        _sourceReferenceField = _sourceList.SPFields.GetField(Constants.HFA90); ;
                                        break;
                                    }
                                }

                                // This applies to any template on an Online site: MODIFIEDVERSIONS
                                // resolves to the DESTINATIONLINKCOLUMNNAME field.
                                if (_sourceList.ParentSite.GetLatestSPOspVersionInfo().VersionFamily == SPVersionFamily.Online)
                                {
                                    if ((string.Equals(fieldName, Constants.SPCOLUMN_MODIFIEDVERSIONS, StringComparison.InvariantCultureIgnoreCase)))
                                    {
                                        _sourceReferenceField = _sourceList.SPFields.GetField(Constants.DESTINATIONLINKCOLUMNNAME); ;
                                        break;
                                    }
                                }

                            }
                            catch (Exception ex)
                            {
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelGetSourceAssociateReferenceFieldFunctionFailed, new object[] { fieldName, ex.Message });
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // An outer failure clears the field, so a following GetReferenceValue on a list
                // item finds nothing and yields an empty value.
                _sourceReferenceField = null;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelGetSourceAssociateReferenceFieldFunctionFailed, ex.Message);
            }
        }
        /// <summary>
        /// Finds the destination field by display name or internal name, whichever matches first,
        /// again skipping the text link column. It also records that field's ReferenceName as
        /// _destinationReferenceColumnName. Neither field is reset when nothing matches. A failure
        /// clears _destinationReferenceField but leaves the column name unchanged.
        /// </summary>
        private void GetDestinationAssociateReferenceField(string fieldDisplayName, string fieldInternalName)
        {
            try
            {
                if (_destinationList.SPFields != null)
                {
                    foreach (ListDataService15.SPField _destinationField in _destinationList.SPFields)
                    {
                        if (_destinationField.DisplayName.Equals(Constants.DESTINATIONLINKCOLUMNNAME, StringComparison.InvariantCultureIgnoreCase) && _destinationField.Type.Equals(Constants.SPFIELDTYPE_TEXT, StringComparison.InvariantCultureIgnoreCase))
                        {

                        }
                        else if (string.Equals(_destinationField.DisplayName, fieldDisplayName, StringComparison.InvariantCultureIgnoreCase) || string.Equals(_destinationField.InternalName, fieldInternalName, StringComparison.InvariantCultureIgnoreCase))
                        {
                            _destinationReferenceField = _destinationField;
                            _destinationReferenceColumnName = _destinationReferenceField.ReferenceName;
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                _destinationReferenceField = null;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelGetDestinationAssociateReferenceFieldFunctionFailed, ex.Message);
            }
        }
        /// <summary>
        /// Looks up the version recorded for a path in _tableImportedItems. A value is returned
        /// only when exactly one row matches; zero rows, several rows or a failed filter give an
        /// empty string. The version is read from the fourth column, index 3, so the table's column
        /// order must keep it there.
        /// </summary>
        private string GetLastMigratedVersion(string absolutePath)
        {
            DataRow[] rows = null;
            string versionNumber = string.Empty;
            try
            {
                // The filter is built from the source-argument column prefix and the quoted path.
                rows = _tableImportedItems.Select(Constants.DESTINATIONSTATIC_COLUMN_SOURCE_ARGUMENT + StringFormat.Quotes(absolutePath));
                if ((rows != null) && (rows.Length == 1))
                {
                    versionNumber = rows[0].ItemArray[3].ToString();
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PVCI.Properties.Resources.labelListManagement, PVCI.Properties.Resources.labelGetLastMigratedVersionFunctionFailed, ex.Message);
            }
            return versionNumber;
        }

        /// <summary>
        /// Decides whether write-stream buffering is on. A task value of True or False overrides
        /// the product setting. NotConfigured defers to the product option, where only Enabled
        /// gives true. Any other task value falls through to false.
        /// </summary>
        private bool EffectiveAllowWriteStreamBuffering
        {
            get
            {
                bool bEffectiveAllowWriteStreamBuffering = false;
                if (_taskSettings.FileOptions.AllowWriteStreamBuffering == Model.FileOptions.TaskBufferingOptions.NotConfigured)
                {
                    switch (_productBufferingSettings.BufferingOption)
                    {
                        case ProductBufferingSettings.BufferingOptions.Disabled:
                            bEffectiveAllowWriteStreamBuffering = false;
                            break;
                        case ProductBufferingSettings.BufferingOptions.Enabled:
                            bEffectiveAllowWriteStreamBuffering = true;
                            break;
                        default:
                            bEffectiveAllowWriteStreamBuffering = false;
                            break;
                    }
                }
                else
                {
                    Model.FileOptions.TaskBufferingOptions bufferingOption = this._taskSettings.FileOptions.AllowWriteStreamBuffering;
                    if (bufferingOption == Model.FileOptions.TaskBufferingOptions.False)
                    {
                        bEffectiveAllowWriteStreamBuffering = false;
                    }
                    else if (bufferingOption == Model.FileOptions.TaskBufferingOptions.True)
                    {
                        bEffectiveAllowWriteStreamBuffering = true;
                    }
                }
                return bEffectiveAllowWriteStreamBuffering;
            }
        }

        /// <summary>
        /// The size limit follows the same precedence as the buffering flag: NotConfigured takes
        /// the product's BufferingMaxSizeKB, and any other task value takes the task's own limit,
        /// even when that task value turns buffering off.
        /// </summary>
        private long EffectiveBufferingMaxSizeKB
        {
            get
            {
                long lEffectiveBufferingMaxSizeKB;
                if (_taskSettings.FileOptions.AllowWriteStreamBuffering == Model.FileOptions.TaskBufferingOptions.NotConfigured)
                {
                    lEffectiveBufferingMaxSizeKB = _productBufferingSettings.BufferingMaxSizeKB;
                }
                else
                {
                    lEffectiveBufferingMaxSizeKB = _taskSettings.FileOptions.BufferingMaxSizeKB;
                }
                return lEffectiveBufferingMaxSizeKB;
            }
        }

    }
}
