/*
 * Copies column values onto SharePoint list items, files and folders during an export and gathers
 * any per-field messages into one returned string. SetColumnValues walks the cached source library
 * metadata columns, reworks some date and identity values, passes user values through
 * FetchRepairedUserValue, writes each value with SetMetadataValue and, when the write returns a
 * message, asks AssignAlternateValue for a configured default. The three SetSpecificValues
 * overloads write the cached content-type specific fields of a file, item or folder and hand each
 * result to PerformMandantoryFieldCheck. These methods change formats, DateTimeKind or user query
 * type on _destinationList and reset them in finally blocks. Exceptions caught in them are logged,
 * and the method then returns an empty string.
 */
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.XPlica.Exporting.Model;
using System;
using System.Collections.Specialized;
using System.Globalization;
using System.Linq;
using System.Text;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Methods

        /// <summary>
        /// Extracts Alternative value from the dependant column and assigns
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="objType"></param>
        /// <param name="field"></param>
        /// <param name="columnName"></param>
        /// <param name="outResult"></param>
        /// <returns></returns>
        private string AssignAlternateValue(object obj, RemoteObjectType objType, SPField field, string columnName, out bool outResult)
        {
            // returnResult stays empty and outResult stays false when there are no column mapping
            // settings or no alternate mapping matches; SetColumnValues reads outResult to decide
            // whether this result replaces its own message.
            var returnResult = string.Empty;
            outResult = false;
            if (_columnMappingSettings != null)
            {
                var metadata = string.Empty;
                // Picks the first mapping column whose type equals the br.ki() value and whose
                // Destination equals columnName, ignoring case; when several columns match, only
                // the first is used.
                var alternateMapping = (from targetColumn in _columnMappingSettings.ColumnMapping.columns where targetColumn.type == XPlicaListManagement15.br.ki() && string.Equals(targetColumn.Destination, columnName, StringComparison.InvariantCultureIgnoreCase) select targetColumn).FirstOrDefault();

                // Alternative Mapping is specified
                if (alternateMapping != null)
                {
                    // outResult turns true as soon as a mapping exists, even when its default
                    // value is empty and nothing is written, so the caller will still replace its
                    // message with whatever is returned.
                    outResult = true;
                    // The mapping's DefaultValue is the value written in place of the rejected
                    // source value.
                    var substituteValue = alternateMapping.DefaultValue;
                    if (string.Equals(field.Type, XPlicaListManagement15.br.aay(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.Type, XPlicaListManagement15.br.ast(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // For the two user field types the default value goes through user mapping
                        // first; the mapping lines land in returnResult by ref and are overwritten
                        // below whenever a value is written.
                        substituteValue = FetchRepairedUserValue(substituteValue, field, ref returnResult);
                    }
                    // When the substitute is null or empty, nothing is written and returnResult
                    // keeps only what user mapping put there, or stays empty.
                    if (!string.IsNullOrEmpty(substituteValue))
                    {
                        // Each branch casts obj with "as" to the type its SetMetadataValue
                        // overload takes and marks the value as coming from SharePoint; any other
                        // objType writes nothing.
                        if (objType == RemoteObjectType.RootWeb)
                        {
                            returnResult = SetMetadataValue(obj as SPFile, field, substituteValue, out metadata, AssignMetadataFrom.SharePoint);
                        }
                        // Extract Folder metadata
                        else if (objType == RemoteObjectType.SPFolder)
                        {
                            returnResult = SetMetadataValue(obj as SPFolder, field, substituteValue, out metadata, AssignMetadataFrom.SharePoint);
                        }
                        // Extract Document metadata
                        else if (objType == RemoteObjectType.SPFile)
                        {
                            returnResult = SetMetadataValue(obj as SPListItem, field, substituteValue, out metadata, AssignMetadataFrom.SharePoint);
                        }
                    }
                }
            }
            return returnResult;
        }

        /// <summary>
        /// Checks the existence of column in MetadataColumn table
        /// </summary>
        /// <param name="column"></param>
        /// <param name="field"></param>        
        /// <returns></returns>
        private bool CheckMetadataColumnExistence(LibraryMetadataColumn column, SPField field)
        {
            // Looks the field up in _copylibraryMetadataTable by its internal name and compares
            // that entry's InternalName with the given column's, ignoring case; the result depends
            // only on that comparison.
            if (string.Equals(_copylibraryMetadataTable[field.InternalName].InternalName, column.InternalName, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Reads the column values and sets in metadata
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        private string SetColumnValues(SPListItem item, ref bool mandatoryFieldValueError)
        {
            // Collects one block per field whose write returned a message; from the second block
            // on, an extra empty line is appended first, so messages "A" and "B" come out as "A",
            // a blank line, then "B", each line ending in a newline.
            StringBuilder mandatoryFiedlsWithBlanks = new StringBuilder();

            try
            {
                // The loop runs when columns are to be exported, or when the cache holds any
                // source library metadata columns even if export is switched off.
                if (_taskSettings.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.DoNotExport || _listCache.SourceLibraryMetadataColumns.Count != 0)
                {
                    var sourceCultureInfo = new System.Globalization.CultureInfo(this._sourceList.Locale, false);
                    foreach (var field in _listCache.SourceLibraryMetadataColumns.Keys)
                    {
                        // The invariant short date and long time patterns and name-based user
                        // lookup are applied again on each field; the finally block puts back the
                        // formats and user query type from _taskSettings.Lookup.
                        _destinationList.DateFormat = CultureInfo.InvariantCulture.DateTimeFormat.ShortDatePattern;
                        _destinationList.TimeFormat = CultureInfo.InvariantCulture.DateTimeFormat.LongTimePattern;
                        _destinationList.UserIDQueryType = UserIDQueryType.Name;
                        // destColumn starts as the cached column paired with the field and, once
                        // the existence check passes, is replaced by the _copylibraryMetadataTable
                        // entry for the same internal name, whose ColumnValue is read and may be
                        // rewritten below.
                        var destColumn = _listCache.SourceLibraryMetadataColumns[field];
                        //Check the target metadata column exist or not
                        if (field != null && CheckMetadataColumnExistence(destColumn, field))
                        {
                            string metadata;
                            //Keep the destination value in destColumn
                            destColumn = _copylibraryMetadataTable[field.InternalName];

                            //Initialize
                            var columnValue = string.Empty;
                            var returnResult = string.Empty;
                            var repairedUserValue = string.Empty;
                            //Get source value
                            if (destColumn.ColumnValue != null)
                            {
                                // The date rework only happens when the field's CalendarType is 1,
                                // its internal name matches one of two names, the source list's
                                // BaseTemplate is 106 and the column found through br.boo() holds
                                // one of two format strings.
                                if (field.RegionalSettings.CalendarType == 1 && _copylibraryMetadataTable.ContainsValue(destColumn))
                                {
                                    if (string.Equals(field.InternalName, XPlicaListManagement15.br.afq(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.InternalName, XPlicaListManagement15.br.afr(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (_sourceList.BaseTemplate == 106)
                                        {
                                            try
                                            {
                                                // Any exception in this block is logged by the catch
                                                // below, and the field carries on with its unchanged
                                                // value.
                                                LibraryMetadataColumn sourceColumn = default(LibraryMetadataColumn);
                                                sourceColumn = _copylibraryMetadataTable[XPlicaListManagement15.br.boo()];
                                                if (sourceColumn.ColumnValue != null)
                                                {
                                                    var sourceformat = sourceColumn.ColumnValue as string;
                                                    if (string.Equals(sourceformat, XPlicaListManagement15.br.lb(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(sourceformat, XPlicaListManagement15.br.bcp(), StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        var culturelists = new System.Globalization.CultureInfo(this._destinationList.Locale, false);
                                                        _destinationList.DateFormat = CultureInfo.InvariantCulture.DateTimeFormat.ShortDatePattern;
                                                        _destinationList.TimeFormat = CultureInfo.InvariantCulture.DateTimeFormat.LongTimePattern;
                                                        //Repairing the sourceValue based on culture on source and dest place
                                                        var sourcevalue = destColumn.ColumnValue as string;
                                                        //Validates the input datetime
                                                        var inputdatettUTC = DateTime.MinValue;
                                                        var deststringformat = new System.Globalization.CultureInfo(field.RegionalSettings.Locale, false);
                                                        // The source string is parsed with the source list's
                                                        // locale, assumed to be UTC and kept in UTC; when
                                                        // parsing fails the value is left untouched.
                                                        if (DateTime.TryParse(sourcevalue, new System.Globalization.CultureInfo(this._sourceList.Locale, false), DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out inputdatettUTC))
                                                        {
                                                            //Sets the inputdatetime to destination region
                                                            var reformattedDateTime = DateTime.MinValue;
                                                            // Only the date part survives: a positive
                                                            // TimeZoneBias pins the time to 23:59 UTC, a bias of
                                                            // zero or less to 00:00 UTC. For example, day D at
                                                            // 14:30 becomes D at 23:59 with a bias of 60, and D
                                                            // at 00:00 with a bias of -60.
                                                            if (field.RegionalSettings.TimeZoneBias > 0)
                                                            {
                                                                reformattedDateTime = new System.DateTime(inputdatettUTC.Year, inputdatettUTC.Month, inputdatettUTC.Day, 23, 59, 0, DateTimeKind.Utc);
                                                            }
                                                            else
                                                            {
                                                                reformattedDateTime = new System.DateTime(inputdatettUTC.Year, inputdatettUTC.Month, inputdatettUTC.Day, 0, 0, 0, DateTimeKind.Utc);
                                                            }
                                                            // The new value is formatted with the field's own
                                                            // regional locale, logged next to the old value and
                                                            // then stored back into destColumn, so the write
                                                            // below uses it.
                                                            string destValueToUpdate = reformattedDateTime.ToString(deststringformat.DateTimeFormat);
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.mh(), XPlicaListManagement15.br.bop(), new object[] { XPlicaListManagement15.br.boq(), field.InternalName, destColumn.ColumnValue, destValueToUpdate });
                                                            destColumn.ColumnValue = destValueToUpdate;
                                                        }
                                                    }
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.mh(), XPlicaListManagement15.br.bop(), new object[] { XPlicaListManagement15.br.boq(), ex.Message });
                                            }
                                        }
                                    }
                                }
                                // When the parent web's Version.Family is 1 or lower the value
                                // passes through field.NormalizeValue; higher families use the
                                // plain string. A null ColumnValue leaves columnValue empty.
                                if ((int)_sourceList.ParentWeb.Version.Family <= 1)
                                {
                                    columnValue = field.NormalizeValue(destColumn.ColumnValue.ToString());
                                }
                                else
                                {
                                    columnValue = destColumn.ColumnValue.ToString();
                                }
                            }
                            // Fetch user
                            if (string.Equals(field.Type, XPlicaListManagement15.br.aay(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.Type, XPlicaListManagement15.br.ast(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Mapping messages go into repairedUserValue and are joined to the
                                // write result after SetMetadataValue.
                                columnValue = FetchRepairedUserValue(columnValue, field, ref repairedUserValue);
                            }
                            try
                            {
                                // For TypeDescriptor.Id 544 and one of two internal names, the
                                // comma-separated value is rebuilt from the descriptor name, the
                                // target item ID, the text of the first part after the last br.ϊ()
                                // occurrence and the second part. A value without a comma makes
                                // bdcSourceInfo[1] throw, the catch logs it, and columnValue stays
                                // as it was.
                                if (field.TypeDescriptor.Id == 544)
                                {
                                    if (string.Equals(field.InternalName, XPlicaListManagement15.br.ahu(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.InternalName, XPlicaListManagement15.br.ahx(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (_sourceList != null && !string.IsNullOrEmpty(columnValue))
                                        {
                                            string[] bdcSourceInfo = columnValue.Split(new char[] { ',' });
                                            string bdcId = bdcSourceInfo[0];
                                            string bdcExState = bdcId.Substring(bdcId.LastIndexOf(XPlicaListManagement15.br.ϊ()) + 1);
                                            columnValue = field.TypeDescriptor.Name + XPlicaListManagement15.br.bor() + _targetItem.ID + XPlicaListManagement15.br.ϊ() + bdcExState + XPlicaListManagement15.br.att() + bdcSourceInfo[1];
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.mh(), XPlicaListManagement15.br.bop(), new object[] { XPlicaListManagement15.br.bos(), ex.Message });
                            }
                            // Logs the item name, field type and the value about to be written.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.bng(), XPlicaListManagement15.br.bot(), new object[] { item.Name, field.Type, columnValue });
                            //Assign metadata
                            returnResult = SetMetadataValue(item, field, columnValue, out metadata, AssignMetadataFrom.SharePoint);
                            // Any user-mapping lines are joined to whatever SetMetadataValue
                            // returned, so a field can report a message even when the write itself
                            // returned none.
                            returnResult = AppendActionString(returnResult, repairedUserValue);
                            try
                            {
                                // A message for the field whose type and display name match the
                                // br.kp() and br.bou() values raises _isRelatedFieldError and, for
                                // a non-empty value, stores its parts joined as _requiredTitle.
                                if (!string.IsNullOrEmpty(returnResult) && string.Equals(field.Type, XPlicaListManagement15.br.kp(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(field.DisplayName, XPlicaListManagement15.br.bou(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    _isRelatedFieldError = true;
                                    if (columnValue != String.Empty)
                                    {
                                        string[] splitArr;
                                        // A value wrapped at both ends in the br.apq() value has
                                        // every occurrence of it replaced and is split by
                                        // RpcText.SplitRpcMultiValueString; any other value is
                                        // split on the br.ave() value with empty entries dropped.
                                        if (columnValue.StartsWith(XPlicaListManagement15.br.apq()) && columnValue.EndsWith(XPlicaListManagement15.br.apq()))
                                        {
                                            columnValue = columnValue.Replace(XPlicaListManagement15.br.apq(), XPlicaListManagement15.br.boe()).Trim();
                                            splitArr = RpcText.SplitRpcMultiValueString(columnValue);
                                        }
                                        else
                                        {
                                            splitArr = columnValue.Split(new string[] { XPlicaListManagement15.br.ave() }, StringSplitOptions.RemoveEmptyEntries);
                                        }
                                        string tempval = String.Empty;
                                        foreach (string arr in splitArr)
                                        {
                                            // Each part is followed by the br.xj() value; the
                                            // joined text is then trimmed of surrounding
                                            // whitespace and trailing commas before it is stored.
                                            tempval = tempval + arr + XPlicaListManagement15.br.xj();
                                        }
                                        tempval = tempval.Trim().TrimEnd(new char[] { ',' });
                                        _requiredTitle = tempval.Trim();
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bov(), ex.Message);
                            }

                            // handle multichoice delimiter if needed
                            try
                            {
                                // For the two choice field types cached in
                                // _listCache.ChoiceFields, each option found in the value and not
                                // already present, compared without case, is added trimmed, so the
                                // cached choice list grows to cover the values being written.
                                if (field.Type == XPlicaListManagement15.br.agp() || field.Type == XPlicaListManagement15.br.ajj())
                                {
                                    if (_listCache.ChoiceFields.ContainsKey(field))
                                    {
                                        StringCollection cf = _listCache.ChoiceFields[field];
                                        string[] temp = null;
                                        // For the single-choice type, a value without the wrapper
                                        // is taken as a single option.
                                        if (columnValue.StartsWith(XPlicaListManagement15.br.apq()) && columnValue.EndsWith(XPlicaListManagement15.br.apq()))
                                        {
                                            temp = RpcText.SplitRpcMultiValueString(columnValue);
                                        }
                                        else if (field.Type == XPlicaListManagement15.br.ajj())
                                        {
                                            // For this type an unwrapped value is split on the
                                            // br.ave() value with empty entries dropped.
                                            temp = columnValue.Split(new string[] { XPlicaListManagement15.br.ave() }, StringSplitOptions.RemoveEmptyEntries);
                                        }
                                        else
                                        {
                                            temp = new string[] { columnValue };
                                        }

                                        foreach (string t in temp)
                                        {
                                            // Blank entries are skipped; the presence check uses
                                            // the untrimmed entry while the stored option is
                                            // trimmed.
                                            if (!string.IsNullOrEmpty(t.Trim()))
                                            {
                                                if (!ContainsCaseInSensitive(cf, t))
                                                {
                                                    cf.Add(t.Trim());
                                                }
                                            }
                                        }

                                        // Failures here only log; the field's message and the
                                        // later steps are not affected.
                                        temp = null;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bof(), ex.Message);
                            }

                            // When the write returned a message and mapping settings exist,
                            // AssignAlternateValue is tried with the field's display name; if it
                            // finds a mapping, its result, possibly empty, replaces the message.
                            if (returnResult != string.Empty && _columnMappingSettings != null)
                            {
                                bool alternateMappingStatus = false;
                                var goAlternate = string.Empty;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bog(), new object[] { });
                                goAlternate = AssignAlternateValue(item, RemoteObjectType.SPFile, field, field.DisplayName, out alternateMappingStatus);
                                if (alternateMappingStatus)
                                {
                                    returnResult = goAlternate;
                                }
                            }

                            // Only non-empty results reach the returned text; a field whose
                            // alternate write succeeded without a message adds nothing.
                            if (returnResult != string.Empty)
                            {
                                if (mandatoryFiedlsWithBlanks.Length != 0)
                                {
                                    mandatoryFiedlsWithBlanks.AppendLine();
                                }
                                mandatoryFiedlsWithBlanks.AppendLine(returnResult);
                            }
                        }
                    }
                }
                if (mandatoryFiedlsWithBlanks.Length == 0)
                {
                    return string.Empty;
                }
                return mandatoryFiedlsWithBlanks.ToString();
            }
            catch (Exception ex)
            {
                // After logging, finally runs and the method returns an empty string, discarding
                // messages gathered so far.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bop(), ex.Message);
            }
            finally
            {
                // Runs on every exit, including the early returns, so later work on
                // _destinationList sees the configured lookup formats and user query type again.
                _destinationList.DateFormat = _taskSettings.Lookup.DateFormat;
                _destinationList.TimeFormat = _taskSettings.Lookup.TimeFormat;
                _destinationList.UserIDQueryType = _taskSettings.Lookup.MetadataUserIDQueryType;
            }
            return string.Empty;
        }

        /// <summary>
        /// Retreive content type specific values from web
        /// </summary>
        /// <param name="file"></param>
        /// <returns></returns>
        private string SetSpecificValues(SPFile file, ref bool mandatoryFiedlValueError)
        {
            // Holds the text PerformMandantoryFieldCheck adds for the file's cached content-type
            // specific fields; an empty builder makes the method return an empty string.
            StringBuilder mandatoryFiedlsWithBlanks = new StringBuilder();
            try
            {
                // When SharePoint columns are not to be exported, nothing is written and the
                // result is empty.
                if (_taskSettings.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.DoNotExport)
                {
                    var sourceCultureInfo = new System.Globalization.CultureInfo(this._sourceList.Locale, false);
                    // Values are assigned as local times during the loop; finally switches back to
                    // UTC and restores the lookup formats and user query type.
                    _destinationList.DateTimeKind = System.DateTimeKind.Local;
                    foreach (var field in _listCache.SpecifcValueFields.Keys)
                    {
                        MappingColumns lookupColumn = _listCache.SpecifcValueFields[field];
                        if (field != null)
                        {
                            var metadata = string.Empty;
                            var lookupValue = string.Empty;
                            var returnResult = string.Empty;
                            var repairedUserValue = string.Empty;

                            // Without a Source the value is not written, yet the mandatory check
                            // below still runs with empty value, metadata and result.
                            if (lookupColumn.Source != null)
                            {
                                lookupValue = lookupColumn.Source;
                                // Fetch user
                                if (string.Equals(field.Type, XPlicaListManagement15.br.aay(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.Type, XPlicaListManagement15.br.ast(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    lookupValue = FetchRepairedUserValue(lookupValue, field, ref repairedUserValue);
                                }
                                //Assign metadata
                                returnResult = SetMetadataValue(file, field, lookupValue, out metadata, AssignMetadataFrom.LookUp);
                                // User-mapping lines are joined to the write result before the
                                // mandatory check sees it.
                                returnResult = AppendActionString(returnResult, repairedUserValue);
                            }
                            // The builder and the flag go to PerformMandantoryFieldCheck; nothing
                            // else in this method adds to the returned text.
                            PerformMandantoryFieldCheck(field, lookupValue, metadata, returnResult, mandatoryFiedlsWithBlanks, ref mandatoryFiedlValueError);
                        }
                    }
                }
                if (mandatoryFiedlsWithBlanks.Length == 0)
                {
                    return string.Empty;
                }
                return mandatoryFiedlsWithBlanks.ToString();
            }
            catch (Exception ex)
            {
                // After logging, finally runs and the method returns an empty string.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bon(), ex.Message);
            }
            finally
            {
                _destinationList.DateFormat = _taskSettings.Lookup.DateFormat;
                _destinationList.TimeFormat = _taskSettings.Lookup.TimeFormat;
                _destinationList.DateTimeKind = System.DateTimeKind.Utc;
                _destinationList.UserIDQueryType = _taskSettings.Lookup.MetadataUserIDQueryType;
            }

            return string.Empty;
        }

        /// <summary>
        /// Reads the content type specific value of the item
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        private string SetSpecificValues(SPListItem item, ref bool mandatoryFieldValueError)
        {
            StringBuilder mandatoryFieldsWithBlanks = new StringBuilder();
            // Unlike the file and folder overloads, this one clears the flag up front and has no
            // export-setting check around the loop.
            mandatoryFieldValueError = false;

            try
            {
                _destinationList.DateTimeKind = System.DateTimeKind.Local;
                // Reset to false before this item's fields are processed.
                _doesItemContainsBDCField = false;
                foreach (var field in _listCache.SpecifcValueFields.Keys)
                {
                    MappingColumns lookupColumn = null;
                    // Each field has its own try block, so a failing field is logged and the loop
                    // moves on to the next one.
                    try
                    {
                        lookupColumn = _listCache.SpecifcValueFields[field];
                        #region CheckFields
                        // Fields that are null or whose display name equals any of three names,
                        // ignoring case, are skipped without a mandatory check.
                        if (field == null || string.Compare(XPlicaListManagement15.br.aly(), field.DisplayName, true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(XPlicaListManagement15.br.alz(), field.DisplayName, true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(XPlicaListManagement15.br.ama(), field.DisplayName, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            continue;
                        }
                        #endregion
                        var lookupValue = lookupColumn.Source;
                        string metadata = string.Empty;
                        string repairedUserValue = string.Empty;


                        // Fetch user
                        if (string.Equals(field.Type, XPlicaListManagement15.br.aay(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.Type, XPlicaListManagement15.br.ast(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Mapping lines go into repairedUserValue and are joined to the write
                            // result below.
                            lookupValue = FetchRepairedUserValue(lookupValue, field, ref repairedUserValue);
                        }
                        //Assign metadata
                        string returnResult = SetMetadataValue(item, field, lookupValue, out metadata, AssignMetadataFrom.LookUp);
                        returnResult = AppendActionString(returnResult, repairedUserValue);
                        // Every field that passed the skip check reaches the mandatory check,
                        // whether or not the write returned a message.
                        PerformMandantoryFieldCheck(field, lookupValue, metadata, returnResult, mandatoryFieldsWithBlanks, ref mandatoryFieldValueError);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bol(), ex.Message);
                    }
                }
                if (mandatoryFieldsWithBlanks.Length == 0)
                {
                    return string.Empty;
                }
                return mandatoryFieldsWithBlanks.ToString();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bom(), ex.Message);
            }
            finally
            {
                // Only DateTimeKind is set back to UTC here; date and time formats and the user
                // query type are left as they are.
                _destinationList.DateTimeKind = System.DateTimeKind.Utc;
            }
            return string.Empty;
        }


        /// <summary>
        /// Reads the content type specific value of the Folder
        /// </summary>
        /// <param name="folder"></param>
        /// <returns></returns>
        private string SetSpecificValues(SPFolder folder, ref bool mandatoryFiedlValueError)
        {
            // Same flow as the file overload, but SetMetadataValue takes the folder and the
            // invariant formats are also applied during the loop.
            StringBuilder mandatoryFiedlsWithBlanks = new StringBuilder();
            try
            {
                if (_taskSettings.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.DoNotExport)
                {
                    var sourceCultureInfo = new System.Globalization.CultureInfo(this._sourceList.Locale, false);
                    // Invariant date and time patterns are in force while folder values are
                    // assigned. The finally block restores the configured patterns and switches
                    // DateTimeKind back to UTC.
                    _destinationList.DateFormat = CultureInfo.InvariantCulture.DateTimeFormat.ShortDatePattern;
                    _destinationList.TimeFormat = CultureInfo.InvariantCulture.DateTimeFormat.LongTimePattern;
                    _destinationList.DateTimeKind = System.DateTimeKind.Local;
                    foreach (var field in _listCache.SpecifcValueFields.Keys)
                    {
                        MappingColumns lookupColumn = _listCache.SpecifcValueFields[field];
                        if (field != null)
                        {
                            var metadata = string.Empty;
                            var lookupValue = string.Empty;
                            var returnResult = string.Empty;
                            var repairedUserValue = string.Empty;
                            // Without a Source the value is not written, and the mandatory check
                            // still runs with empty value, metadata and result.
                            if (lookupColumn.Source != null)
                            {
                                lookupValue = lookupColumn.Source;
                                // Fetch user
                                if (string.Equals(field.Type, XPlicaListManagement15.br.aay(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(field.Type, XPlicaListManagement15.br.ast(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    lookupValue = FetchRepairedUserValue(lookupValue, field, ref repairedUserValue);
                                }
                                //Assign metadata
                                returnResult = SetMetadataValue(folder, field, lookupValue, out metadata, AssignMetadataFrom.LookUp);
                                returnResult = AppendActionString(returnResult, repairedUserValue);
                            }
                            // The builder and the flag go to PerformMandantoryFieldCheck; an empty
                            // builder at the end means an empty result.
                            PerformMandantoryFieldCheck(field, lookupValue, metadata, returnResult, mandatoryFiedlsWithBlanks, ref mandatoryFiedlValueError);
                        }
                    }
                }
                if (mandatoryFiedlsWithBlanks.Length == 0)
                {
                    return string.Empty;
                }
                return mandatoryFiedlsWithBlanks.ToString();
            }
            catch (Exception ex)
            {
                // After logging, finally runs and the method returns an empty string.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.alf(), XPlicaListManagement15.br.bok(), ex.Message);
            }
            finally
            {
                _destinationList.DateFormat = _taskSettings.Lookup.DateFormat;
                _destinationList.TimeFormat = _taskSettings.Lookup.TimeFormat;
                _destinationList.DateTimeKind = System.DateTimeKind.Utc;
                _destinationList.UserIDQueryType = _taskSettings.Lookup.MetadataUserIDQueryType;
            }
            return string.Empty;
        }

        /// <summary>
        /// Repairs User values and fills in repaired values
        /// </summary>
        /// <param name="repairedValue"></param>
        /// <param name="field"></param>
        /// <param name="errorMessage"></param>
        /// <returns></returns>
        private string FetchRepairedUserValue(string repairedValue, SPField field, ref string errorMessage)
        {
            // One builder gathers a formatted line per mapped user; the other gathers the names
            // whose lookups ended in any other status.
            StringBuilder repairedValueBuilder = new StringBuilder();
            StringBuilder errorValueBuilder = new StringBuilder();
            char[] userValueSplitChar = new char[] { ';' };
            // The input is split on semicolons with empty entries dropped, so "a;;b" gives the two
            // names "a" and "b".
            string[] userNames = repairedValue.Split(userValueSplitChar, StringSplitOptions.RemoveEmptyEntries);
            // Mapping only runs for the br.ast() type, or for the br.aay() type when exactly one
            // name is present; otherwise the input comes back unchanged and errorMessage becomes
            // empty.
            if ((field.Type == XPlicaListManagement15.br.aay() && userNames.Length == 1) || field.Type == XPlicaListManagement15.br.ast())
            {
                foreach (string userName in userNames)
                {
                    // Each name starts with the br.aka() status and itself as the repaired value;
                    // the lookups below may change both through ref.
                    string currentStatus = XPlicaListManagement15.br.aka();
                    string repairedValueTemp = userName;
                    string actualAccount = string.Empty;
                    //Query for mapping
                    if (QueryMappedUser(userName, true, ref repairedValueTemp, ref currentStatus, ref actualAccount))
                    {
                        AddUserMappingRow(userName, repairedValueTemp);
                    }
                    else if (QueryMappedDomain(userName, ref repairedValueTemp, ref currentStatus))
                    {
                        AddUserMappingRow(userName, repairedValueTemp);
                    }
                    else
                    {
                        // actualAccount is whatever QueryMappedUser left in it; the email lookup
                        // is called only when the other two lookups return false.
                        QueryEmailMapping(actualAccount, userName, ref repairedValueTemp, ref currentStatus);
                    }

                    //Building result
                    if (currentStatus == XPlicaListManagement15.br.aka())
                    {
                        repairedValueBuilder.AppendLine(string.Format(XPlicaListManagement15.br.boi(), field.DisplayName, repairedValueTemp));
                    }
                    else if (currentStatus == XPlicaListManagement15.br.bbd())
                    {
                        repairedValueBuilder.AppendLine(string.Format(XPlicaListManagement15.br.boj(), field.DisplayName, repairedValueTemp));
                    }
                    else
                    {
                        errorValueBuilder.Append(repairedValueTemp + XPlicaListManagement15.br.ave());
                    }
                }
                // The returned value becomes the error entries joined, trailing semicolons
                // trimmed; when every name ends in one of the two listed statuses it is an empty
                // string.
                repairedValue = errorValueBuilder.ToString().TrimEnd(new char[] { ';' });
            }
            // errorMessage holds the mapped-user lines; callers join them to the SetMetadataValue
            // result with AppendActionString.
            errorMessage = repairedValueBuilder.ToString();
            return repairedValue;
        }
        #endregion
    }
}
