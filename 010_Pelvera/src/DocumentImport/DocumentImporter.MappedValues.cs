/*
 * Turns one imported record into a single text of converted field values for a RemoteDocument,
 * with one builder for each way a field can be mapped: by a row value, by a fixed source name, or
 * by a parameter expression. Each builder walks ColumnRegistry.FieldsByColumn and keeps only
 * import fields that belong to its own column set (mappedValueColumns, sourceValueColumns or
 * parameterColumns). It then works out a raw value, converts it through document.ApplyFieldValue
 * and appends the result with a separator. On the way it may swap in a mapping default, remap user
 * names through the users and domains mapping files, grow the choice lists in
 * ColumnRegistry.ChoiceValues and append notices about missing sources or empty required fields.
 * Failures for one field are logged and that field is skipped; a failure outside the loop is
 * logged and gives an empty result.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Linq;
using System.Text;
using BdcFields;
using Evaluation;
using Logging;
using Resources;
using Pelvera.DocKIT.Controls;
namespace DocumentImport
{
    public partial class DocumentImporter : ImportBase, IDocumentMapper, IColumnValueSource, IDisposableSource
    {
        #region Methods

        #region Private Methods

        /// <summary>
        /// Builds the text for value-mapped fields from the cells of one DataRow. The returned
        /// string holds notices and converted values in FieldsByColumn key order. For example, if
        /// Title converts to "Report" and Status to "Open", the result is "Report", separator,
        /// "Open", separator. isPlaceHolder is set once any enabled top-level field that is being
        /// updated ends up with an empty customColumnValue.
        /// </summary>
        private string BuildMappedValues(RemoteDocument document, DataRow row, out bool isPlaceHolder)
        {

            // One builder receives both the notices (missing source, required field) and the
            // converted values, so the caller gets them as a single string.
            StringBuilder valueBuilder = new StringBuilder();
            isPlaceHolder = false;
            // Declared outside the loop but reset for every column, so a mapping entry found for
            // an earlier column is never used in a later column's default-value step.
            MappingColumns mappingColumns = null;
            try
            {
                BdcField objSPField = null;
                foreach (DataColumn targetDc in ColumnRegistry.FieldsByColumn.Keys)
                {
                    try
                    {
                        objSPField = null;
                        mappingColumns = null;
                        objSPField = ColumnRegistry.FieldsByColumn[targetDc];
                        // Skips columns with no field, fields not marked for import and columns
                        // handled by the other two builders, so each column is processed by at
                        // most one builder.
                        if (objSPField == null || !ColumnRegistry.ImportFields.Contains(objSPField) || !mappedValueColumns.Contains(targetDc))
                            continue;

                        // If reading the raw value throws, status stays false and the column is
                        // skipped after logging, so it adds neither a value nor a required-field
                        // notice.
                        bool status = false;
                        string columnValue = string.Empty;
                        try
                        {
                            // In Advanced mode, a target column whose name also exists in the
                            // source table is read directly by that name, and ColumnMapping is not
                            // consulted. Unlike the mapped-source branch below, this value is not
                            // trimmed.
                            if (AppConfig2.DateFormats.Mode == QueryValueMode.Advanced && sourceTable.Columns.Contains(targetDc.ColumnName))
                            {
                                columnValue = row[targetDc.ColumnName.Trim()].ToString();
                            }
                            else
                            {
                                // The first value-type mapping entry whose Destination equals the
                                // target column name, ignoring case, is used; the break stops the
                                // search there.
                                foreach (MappingColumns objMappedCols in ImportSettings.ColumnMapping.Columns)
                                {
                                    if (string.Equals(objMappedCols.type, ResourceStrings.ValueMappingType(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(objMappedCols.Destination, targetDc.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mappingColumns = objMappedCols;

                                        // When the mapped source column exists, its cell is read
                                        // and trimmed. Otherwise a missing-source notice is
                                        // appended and the raw value stays empty.
                                        if (sourceTable.Columns.Contains(objMappedCols.Source))
                                        {
                                            columnValue = row[objMappedCols.Source].ToString().Trim();
                                        }
                                        else
                                        {
                                            //since the query values can't be provided in the custom import, we are notifying the user about 
                                            //field mapped with value mode scenario and sources file doesn't has mapped source field
                                            valueBuilder.Append(ResourceStrings.MessagePrefix() + objMappedCols.Source + ResourceStrings.MissingSourceSuffix());
                                            columnValue = "";
                                        }
                                        break;
                                    }
                                }

                                //adding this else part since value mode anyhow will take field name (if user not mapped through UI).
                                if (string.IsNullOrEmpty(columnValue) && sourceTable.Columns.Contains(targetDc.ColumnName))
                                {
                                    columnValue = row[targetDc.ColumnName.Trim()].ToString();
                                }
                            }
                            status = true;
                        }
                        catch (Exception ex)
                        {
                            status = false;
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappedColumnReadError(), ex.Message, targetDc.ColumnName);
                        }
                        if (!status)
                        {
                            continue;
                        }

                        // Lookup fields record the raw, unconverted value in
                        // ColumnRegistry.LookupValues, keyed by the field, before any default or
                        // user remapping is applied.
                        if (string.Equals(objSPField.Kind, ResourceStrings.LookupKind(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(objSPField.Kind, ResourceStrings.LookupMultiKind(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            ColumnRegistry.LookupValues.Add(objSPField, columnValue);
                        }
                        string customColumnValue = string.Empty;
                        // ApplyFieldValue returns the text that is appended, and also fills
                        // customColumnValue, which the required-field checks below test for
                        // emptiness.
                        string convertedValue = document.ApplyFieldValue(objSPField, columnValue, out customColumnValue);
                        // The default step runs when the conversion produced text or the raw value
                        // was empty. It is skipped when a non-empty raw value converted to
                        // nothing. When a mapping entry exists, DefaultType is UseDefault or
                        // UseFieldDefault and DefaultValue is not the NoneValue string, the
                        // default replaces the raw value and is converted again. This also
                        // overrides a value that had already converted to non-empty text.
                        if (string.IsNullOrEmpty(convertedValue) == false || string.IsNullOrEmpty(columnValue))
                        {
                            if (mappingColumns != null && (ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.UseDefault || ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.UseFieldDefault) && (ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.UseDefault || ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.UseFieldDefault))
                            {
                                if (string.Equals(mappingColumns.DefaultValue, ResourceStrings.NoneValue(), StringComparison.InvariantCultureIgnoreCase) == false)
                                {
                                    columnValue = mappingColumns.DefaultValue;
                                    convertedValue = document.ApplyFieldValue(objSPField, columnValue, out customColumnValue);
                                }
                            }
                        }
                        // First user remapping step. The whole raw value is matched against each
                        // users-mapping Source, ignoring case, and the first match is converted
                        // again using its Destination. columnValue itself is not changed, so the
                        // domain step below still matches against the original raw value.
                        if (objSPField.Kind == ResourceStrings.UserKind() || objSPField.Kind == ResourceStrings.UserMultiKind())
                        {
                            if (string.IsNullOrEmpty(convertedValue) == false || string.IsNullOrEmpty(columnValue))
                            {
                                // The mapping file is read again for every user field of every
                                // row. The shared defaultUserOptions field is overwritten here and
                                // again by the domains read below.
                                defaultUserOptions = PermissionsMappingSettings.ReadDefaultUsersOptions(AppConfig2.NtfsOptions.UsersMappingFile, true, false);
                                if (defaultUserOptions != null && string.IsNullOrEmpty(columnValue) == false)
                                {
                                    List<MappingUsers> objMappedUsersList = defaultUserOptions.PermissionsMapping.UsersList;
                                    string newUserName = string.Empty;
                                    foreach (MappingUsers user in objMappedUsersList)
                                    {
                                        if (string.Equals(user.Source, columnValue, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            newUserName = user.Destination;
                                            convertedValue = document.ApplyFieldValue(objSPField, newUserName, out customColumnValue);
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                        // Second user remapping step, driven by the domains mapping file. It can
                        // overwrite the converted value produced by the users step above.
                        if (objSPField.Kind == ResourceStrings.UserKind() || objSPField.Kind == ResourceStrings.UserMultiKind())
                        {
                            if (string.IsNullOrEmpty(convertedValue) == false || string.IsNullOrEmpty(columnValue))
                            {
                                defaultUserOptions = PermissionsMappingSettings.ReadDefaultUsersOptions(AppConfig2.NtfsOptions.DomainsMappingFile, false, true);
                                if (defaultUserOptions != null && string.IsNullOrEmpty(columnValue) == false)
                                {
                                    List<MappingDomains> objMappedDomainsList = defaultUserOptions.PermissionsMapping.DomainsList;
                                    string newUserName = string.Empty;
                                    new DomainContext();
                                    // The raw value is split into a user part and a domain part by
                                    // DomainHelper. Only the user part is compared against the
                                    // mapping entries.
                                    string userName = DomainHelper.ExtractUserName(columnValue);
                                    string userDomain = DomainHelper.ExtractDomain(columnValue);
                                    foreach (MappingDomains user in objMappedDomainsList)
                                    {
                                        // Each entry's Source is a comma-separated list of names,
                                        // compared after trimming and ignoring case. For example,
                                        // Source "alpha, beta" matches a raw value whose user part
                                        // is "beta".
                                        string[] sourceNames = user.Source.Split(',');
                                        foreach (string sourceName in sourceNames)
                                        {
                                            if (string.Equals(sourceName.Trim(), userName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // The Destination decides the layout. A Destination
                                                // containing a dot goes after the original domain,
                                                // joined by UserDomainSeparator. Otherwise the
                                                // Destination comes first, followed by
                                                // DomainSeparator and the original domain.
                                                if (user.Destination.Contains('.'))
                                                {
                                                    newUserName = userDomain + ResourceStrings.UserDomainSeparator() + user.Destination;
                                                }
                                                else
                                                {
                                                    newUserName = user.Destination + ResourceStrings.DomainSeparator() + userDomain;
                                                }
                                                convertedValue = document.ApplyFieldValue(objSPField, newUserName, out customColumnValue);
                                                // This break leaves only the inner loop over names,
                                                // so later entries are still checked and a later
                                                // matching entry overwrites the converted value: the
                                                // last match wins.
                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        // Without updateSettings every field counts as updated. With it, only
                        // fields whose Name is listed in UpdatedFieldNames take part in the
                        // required-field checks.
                        bool isUpdated = false;
                        if (updateSettings == null)
                        {
                            isUpdated = true;
                        }
                        else
                        {
                            isUpdated = updateSettings.UpdatedFieldNames.Contains(objSPField.Name);
                        }

                        // Choice fields only take this path when ColumnRegistry.ChoiceValues has
                        // an entry for the field. A value that starts and ends with QuoteMarker is
                        // split by SplitQuoted; any other value is split on ';', so "Red;Blue"
                        // gives "Red" and "Blue".
                        if (objSPField.Kind == ResourceStrings.ChoiceKind() || objSPField.Kind == ResourceStrings.MultiChoiceKind())
                        {
                            if (ColumnRegistry.ChoiceValues.ContainsKey(objSPField))
                            {
                                StringCollection dummyHolders = ColumnRegistry.ChoiceValues[objSPField];
                                string[] valueSplits = null;
                                if (columnValue.StartsWith(ResourceStrings.QuoteMarker()) && columnValue.EndsWith(ResourceStrings.QuoteMarker()))
                                {
                                    valueSplits = ListValueSplitter.FieldNameEncoder.SplitQuoted(columnValue);
                                }
                                else
                                {
                                    valueSplits = columnValue.Split(';');
                                }
                                foreach (string valueSplit in valueSplits)
                                {
                                    string dummyHolder = string.Empty;
                                    // When TryMatchValue finds no match in the field's choice
                                    // collection, its trimmed out value is added to that
                                    // collection. The registry therefore grows with new choices as
                                    // rows are imported.
                                    if (!BdcField.TryMatchValue(dummyHolders, valueSplit, out dummyHolder))
                                    {
                                        dummyHolders.Add(dummyHolder.Trim());
                                    }
                                }
                                valueSplits = null;
                                // Required check for choices. The field must be updated, enabled
                                // (checked only when updateSettings is null), have an empty
                                // ParentName, and have a customColumnValue that is empty once
                                // quote markers are removed and whitespace is trimmed.
                                if (isUpdated && (updateSettings == null ? objSPField.IsEnabled : true) && (objSPField.ParentName == string.Empty) && (customColumnValue.Replace(ResourceStrings.QuoteMarker(), "").Trim() == string.Empty))
                                {
                                    isPlaceHolder = true;
                                    valueBuilder.Append(ResourceStrings.MessagePrefix() + objSPField.Title + ResourceStrings.RequiredFieldSuffix());
                                }
                            }
                        }
                        else if (!IsHandledKind(objSPField.Kind))
                        {
                            if (isUpdated)
                            {
                                bool isPlaceHolder1 = (updateSettings == null ? objSPField.IsEnabled : true);
                                if (isPlaceHolder1 && objSPField.ParentName == string.Empty && customColumnValue == string.Empty)
                                {
                                    isPlaceHolder = true;
                                    valueBuilder.Append(ResourceStrings.MessagePrefix() + objSPField.Title + ResourceStrings.RequiredFieldSuffix());
                                }
                            }
                        }
                        // Only non-empty converted values are appended, each followed by
                        // ValueSeparator. The flag below is set without appending a notice, for a
                        // value that converted to text while customColumnValue stayed empty.
                        if (convertedValue != string.Empty)
                        {
                            valueBuilder.Append(convertedValue + ResourceStrings.ValueSeparator());
                            //Setting this variable to notifying the user that title fields is imported without values.
                            if (isUpdated)
                            {
                                bool isPlaceHolder2 = (updateSettings == null ? objSPField.IsEnabled : true);
                                if (isPlaceHolder2 && objSPField.ParentName == string.Empty && customColumnValue == string.Empty)
                                {
                                    isPlaceHolder = true;
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.FieldValueError(), ex.Message);
                    }
                }

                if (valueBuilder.Length == 0)
                    return string.Empty;

                return valueBuilder.ToString();

            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.BuildValuesError(), ex.Message);
            }
            return string.Empty;
        }

        /// <summary>
        /// Builds the text for source-mapped fields without reading any row. The value passed to
        /// ApplyFieldValue is the Source name from the matching source-type mapping entry, so each
        /// call gives the same result for that field. If no entry matches, the name stays empty and
        /// an empty value is converted. There is no default step, no lookup recording and no user
        /// or domain remapping.
        /// </summary>
        private string BuildSourceValues(RemoteDocument document, out bool isPlaceHolder)
        {

            StringBuilder valueBuilder = new StringBuilder();
            isPlaceHolder = false;
            try
            {
                BdcField objSPField = null;
                foreach (DataColumn targetDc in ColumnRegistry.FieldsByColumn.Keys)
                {
                    try
                    {
                        objSPField = null;
                        objSPField = ColumnRegistry.FieldsByColumn[targetDc];
                        if (objSPField == null || !ColumnRegistry.ImportFields.Contains(objSPField) || !sourceValueColumns.Contains(targetDc))
                            continue;

                        bool status = false;
                        string sourceColumnName = string.Empty;
                        try
                        {
                            // The first source-type entry whose Destination equals the target
                            // column name, ignoring case, supplies the name; later entries are
                            // ignored.
                            foreach (MappingColumns objMappedCols in ImportSettings.ColumnMapping.Columns)
                            {
                                if (string.Equals(objMappedCols.type, ResourceStrings.SourceMappingType(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(objMappedCols.Destination, targetDc.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    sourceColumnName = objMappedCols.Source;
                                    break;
                                }
                            }
                            status = true;
                        }
                        catch (Exception ex)
                        {
                            status = false;
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappedColumnReadError(), ex.Message, targetDc.ColumnName);
                        }
                        if (!status)
                        {
                            continue;
                        }

                        string customColumnValue = string.Empty;
                        // The Source name itself is converted as the field value.
                        string convertedValue = document.ApplyFieldValue(objSPField, sourceColumnName, out customColumnValue);
                        bool isUpdated = false;
                        if (updateSettings == null)
                        {
                            isUpdated = true;
                        }
                        else
                        {
                            isUpdated = updateSettings.UpdatedFieldNames.Contains(objSPField.Name);
                        }

                        // Choice splitting and registry growth work as in BuildMappedValues, but
                        // they are applied to the Source name instead of a cell value.
                        if (objSPField.Kind == ResourceStrings.ChoiceKind() || objSPField.Kind == ResourceStrings.MultiChoiceKind())
                        {
                            if (ColumnRegistry.ChoiceValues.ContainsKey(objSPField))
                            {
                                StringCollection dummyHolders = ColumnRegistry.ChoiceValues[objSPField];
                                string[] valueSplits = null;
                                if (sourceColumnName.StartsWith(ResourceStrings.QuoteMarker()) && sourceColumnName.EndsWith(ResourceStrings.QuoteMarker()))
                                {
                                    valueSplits = ListValueSplitter.FieldNameEncoder.SplitQuoted(sourceColumnName);
                                }
                                else
                                {
                                    valueSplits = sourceColumnName.Split(';');
                                }
                                foreach (string valueSplit in valueSplits)
                                {
                                    string dummyHolder = string.Empty;
                                    if (!BdcField.TryMatchValue(dummyHolders, valueSplit, out dummyHolder))
                                    {
                                        dummyHolders.Add(dummyHolder.Trim());
                                    }
                                }
                                valueSplits = null;
                                if (isUpdated && (updateSettings == null ? objSPField.IsEnabled : true) && (objSPField.ParentName == string.Empty) && (customColumnValue.Replace(ResourceStrings.QuoteMarker(), "").Trim() == string.Empty))
                                {
                                    isPlaceHolder = true;
                                    valueBuilder.Append(ResourceStrings.MessagePrefix() + objSPField.Title + ResourceStrings.RequiredFieldSuffix());
                                }
                            }
                        }
                        else if (!IsHandledKind(objSPField.Kind) && isUpdated && (updateSettings == null ? objSPField.IsEnabled : true) && objSPField.ParentName == string.Empty && customColumnValue == string.Empty)
                        {
                            isPlaceHolder = true;
                            valueBuilder.Append(ResourceStrings.MessagePrefix() + objSPField.Title + ResourceStrings.RequiredFieldSuffix());
                        }

                        // A non-empty conversion is appended with the separator. An empty
                        // customColumnValue on an enabled, updated, top-level field still sets
                        // isPlaceHolder, but no notice is appended.
                        if (convertedValue != string.Empty)
                        {
                            valueBuilder.Append(convertedValue + ResourceStrings.ValueSeparator());
                            //Setting this variable to notifying the user that title fields is imported without values.
                            if (isUpdated)
                            {
                                if ((updateSettings == null ? objSPField.IsEnabled : true) && objSPField.ParentName == string.Empty && customColumnValue == string.Empty)
                                {
                                    isPlaceHolder = true;
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Errors are logged per field, so one bad field does not stop the
                        // remaining columns.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.FieldValueError(), ex.Message);
                    }
                }

                if (valueBuilder.Length == 0)
                    return string.Empty;

                return valueBuilder.ToString();

            }
            catch (Exception ex)
            {
                // An outer failure drops the collected text and returns string.Empty.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.BuildValuesError(), ex.Message);
            }
            return string.Empty;
        }


        /// <summary>
        /// Builds the text for parameter-mapped fields. Each value comes from ProcessTable, which
        /// is given the row and the caller's expression. Compared with BuildMappedValues, defaults
        /// apply only for UseDefault, the users mapping applies to every kind, and lookup values
        /// are not recorded.
        /// </summary>
        private string BuildParameterizedValues(RemoteDocument document, DataRow row, out bool isPlaceHolder, string expression)
        {

            StringBuilder valueBuilder = new StringBuilder();
            isPlaceHolder = false;
            MappingColumns mappingColumns = null;
            try
            {
                BdcField objSPField = null;
                foreach (DataColumn targetDc in ColumnRegistry.FieldsByColumn.Keys)
                {
                    try
                    {
                        objSPField = null;
                        mappingColumns = null;
                        objSPField = ColumnRegistry.FieldsByColumn[targetDc];
                        if (objSPField == null || !ColumnRegistry.ImportFields.Contains(objSPField) || !parameterColumns.Contains(targetDc))
                            continue;

                        bool status = false;
                        string sourceColumnName = string.Empty;
                        string customSource = string.Empty;
                        try
                        {
                            foreach (MappingColumns objMappedCols in ImportSettings.ColumnMapping.Columns)
                            {
                                // The first parameter-type entry for this target column is used,
                                // and the loop always breaks after it.
                                if (string.Equals(objMappedCols.type, ResourceStrings.ParameterMappingType(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(objMappedCols.Destination, targetDc.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    mappingColumns = objMappedCols;
                                    // ProcessTable is called with the target column name, not with
                                    // the entry's Source. Its returned string becomes the raw
                                    // value, and customSource is returned through the out
                                    // parameter.
                                    sourceColumnName = ProcessTable(targetDc.ColumnName, row, expression, false, out customSource);
                                    // A non-empty customSource is reported as a notice made of
                                    // ParameterMessagePrefix, the Destination,
                                    // ParameterMessageSeparator and customSource. It is appended
                                    // before this field's converted value.
                                    if (string.IsNullOrEmpty(customSource))
                                    {
                                        break;
                                    }
                                    valueBuilder.Append(ResourceStrings.ParameterMessagePrefix() + objMappedCols.Destination + ResourceStrings.ParameterMessageSeparator() + customSource);
                                    break;
                                }
                            }

                            status = true;
                        }
                        catch (Exception ex)
                        {
                            status = false;
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.MappedColumnReadError(), ex.Message, targetDc.ColumnName);
                        }
                        if (!status)
                        {
                            continue;
                        }

                        string customColumnValue = string.Empty;
                        string convertedValue = document.ApplyFieldValue(objSPField, sourceColumnName, out customColumnValue);

                        // Same entry condition as the default step in BuildMappedValues.
                        if (string.IsNullOrEmpty(convertedValue) == false || string.IsNullOrEmpty(sourceColumnName))
                        {
                            // Unlike BuildMappedValues, UseFieldDefault does not trigger the
                            // default here.
                            if (mappingColumns != null && ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.UseDefault)
                            {
                                if (string.Equals(mappingColumns.DefaultValue, ResourceStrings.NoneValue(), StringComparison.InvariantCultureIgnoreCase) == false)
                                {
                                    sourceColumnName = mappingColumns.DefaultValue;
                                    convertedValue = document.ApplyFieldValue(objSPField, sourceColumnName, out customColumnValue);
                                }
                            }
                        }
                        if (string.IsNullOrEmpty(convertedValue) == false || string.IsNullOrEmpty(sourceColumnName))
                        {
                            // The users mapping here is read from the location held in
                            // AppConfig2.NtfsOptions.UsersMappingFile, and is not limited to
                            // user field kinds.
                            defaultUserOptions = PermissionsMappingSettings.ReadDefaultUsersOptions(AppConfig2.NtfsOptions.UsersMappingFile, true, false);
                            // A match needs the whole raw value to equal a Source, ignoring case.
                            // The first match wins, and the value is converted again from its
                            // Destination.
                            if (defaultUserOptions != null && string.IsNullOrEmpty(sourceColumnName) == false)
                            {
                                List<MappingUsers> objMappedUsersList = defaultUserOptions.PermissionsMapping.UsersList;
                                string newUserName = string.Empty;
                                foreach (MappingUsers user in objMappedUsersList)
                                {
                                    if (string.Equals(user.Source, sourceColumnName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        newUserName = user.Destination;
                                        convertedValue = document.ApplyFieldValue(objSPField, newUserName, out customColumnValue);
                                        break;
                                    }
                                }
                            }
                        }
                        // The domain remapping is limited to user kinds and follows the same rules
                        // as in BuildMappedValues: comma-separated Source names, a dot in
                        // Destination decides the layout, and the last matching entry wins.
                        if (objSPField.Kind == ResourceStrings.UserKind() || objSPField.Kind == ResourceStrings.UserMultiKind())
                        {
                            if (string.IsNullOrEmpty(convertedValue) == false || string.IsNullOrEmpty(sourceColumnName))
                            {
                                defaultUserOptions = PermissionsMappingSettings.ReadDefaultUsersOptions(AppConfig2.NtfsOptions.DomainsMappingFile, false, true);
                                if (defaultUserOptions != null && string.IsNullOrEmpty(sourceColumnName) == false)
                                {
                                    List<MappingDomains> objMappedDomainsList = defaultUserOptions.PermissionsMapping.DomainsList;
                                    string newUserName = string.Empty;
                                    new DomainContext();
                                    string userName = DomainHelper.ExtractUserName(sourceColumnName);
                                    string userDomain = DomainHelper.ExtractDomain(sourceColumnName);
                                    foreach (MappingDomains user in objMappedDomainsList)
                                    {
                                        string[] sourceNames = user.Source.Split(',');
                                        foreach (string sourceName in sourceNames)
                                        {
                                            if (string.Equals(sourceName.Trim(), userName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (user.Destination.Contains('.'))
                                                {
                                                    newUserName = userDomain + ResourceStrings.UserDomainSeparator() + user.Destination;
                                                }
                                                else
                                                {
                                                    newUserName = user.Destination + ResourceStrings.DomainSeparator() + userDomain;
                                                }
                                                convertedValue = document.ApplyFieldValue(objSPField, newUserName, out customColumnValue);
                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        // The updated status is worked out only after all remapping, so it affects
                        // notices and isPlaceHolder but never the converted value.
                        bool isUpdated = false;
                        if (updateSettings == null)
                        {
                            isUpdated = true;
                        }
                        else
                        {
                            isUpdated = updateSettings.UpdatedFieldNames.Contains(objSPField.Name);
                        }
                        // Choice handling splits the raw value from ProcessTable, after any
                        // default. It is the same as in the other two builders.
                        if (objSPField.Kind == ResourceStrings.ChoiceKind() || objSPField.Kind == ResourceStrings.MultiChoiceKind())
                        {
                            if (ColumnRegistry.ChoiceValues.ContainsKey(objSPField))
                            {
                                StringCollection dummyHolders = ColumnRegistry.ChoiceValues[objSPField];
                                string[] valueSplits = null;
                                if (sourceColumnName.StartsWith(ResourceStrings.QuoteMarker()) && sourceColumnName.EndsWith(ResourceStrings.QuoteMarker()))
                                {
                                    valueSplits = ListValueSplitter.FieldNameEncoder.SplitQuoted(sourceColumnName);
                                }
                                else
                                {
                                    valueSplits = sourceColumnName.Split(';');
                                }
                                foreach (string valueSplit in valueSplits)
                                {
                                    string dummyHolder = string.Empty;
                                    if (!BdcField.TryMatchValue(dummyHolders, valueSplit, out dummyHolder))
                                    {
                                        dummyHolders.Add(dummyHolder.Trim());
                                    }
                                }
                                valueSplits = null;
                                if (isUpdated && (updateSettings == null ? objSPField.IsEnabled : true) && (objSPField.ParentName == string.Empty) && (customColumnValue.Replace(ResourceStrings.QuoteMarker(), "").Trim() == string.Empty))
                                {
                                    isPlaceHolder = true;
                                    valueBuilder.Append(ResourceStrings.MessagePrefix() + objSPField.Title + ResourceStrings.RequiredFieldSuffix());
                                }
                            }
                        }
                        else if (!IsHandledKind(objSPField.Kind))
                        {
                            if (isUpdated)
                            {
                                bool isPlaceHolder2 = (updateSettings == null ? objSPField.IsEnabled : true);
                                if (isPlaceHolder2 && objSPField.ParentName == string.Empty && customColumnValue == string.Empty)
                                {
                                    isPlaceHolder = true;
                                    valueBuilder.Append(ResourceStrings.MessagePrefix() + objSPField.Title + ResourceStrings.RequiredFieldSuffix());
                                }
                            }
                        }
                        // Appends the value and flags isPlaceHolder for an enabled, updated,
                        // top-level field with an empty customColumnValue.
                        if (convertedValue != string.Empty)
                        {
                            valueBuilder.Append(convertedValue + ResourceStrings.ValueSeparator());
                            //Setting this variable to notifying the user that title fields is imported without values.
                            if (isUpdated)
                            {
                                bool isPlaceHolder2 = (updateSettings == null ? objSPField.IsEnabled : true);
                                if (isPlaceHolder2 && objSPField.ParentName == string.Empty && customColumnValue == string.Empty)
                                {
                                    isPlaceHolder = true;
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // A per-field failure is logged; any parameter notice already appended for
                        // that field stays in the result.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.FieldValueError(), ex.Message);
                    }
                }

                if (valueBuilder.Length == 0)
                    return string.Empty;

                return valueBuilder.ToString();

            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.BuildValuesError(), ex.Message);
            }
            return string.Empty;
        }

        /// <summary>
        /// Lists the kinds that skip the generic required-field notice: text, note, number, both
        /// choice kinds, date-time, boolean, both user kinds and URL. Comparison is exact and
        /// case-sensitive, unlike the case-insensitive lookup-kind test. A null kind returns false.
        /// The builders handle choice kinds before calling this, so there it decides only for the
        /// other eight.
        /// </summary>
        private static bool IsHandledKind(string kind)
        {
            if (kind == null)
                return false;

            return kind == ResourceStrings.TextKind()
                || kind == ResourceStrings.NoteKind()
                || kind == ResourceStrings.NumberKind()
                || kind == ResourceStrings.ChoiceKind()
                || kind == ResourceStrings.MultiChoiceKind()
                || kind == ResourceStrings.DateTimeKind()
                || kind == ResourceStrings.BooleanKind()
                || kind == ResourceStrings.UserMultiKind()
                || kind == ResourceStrings.UserKind()
                || kind == ResourceStrings.UrlKind();
        }

        #endregion
        #endregion
    }
}
