namespace DocumentImport
{
    using BdcFields;
    using System;
    using System.Collections.Generic;
    using System.Collections.Specialized;
    using System.Data;
    using System.Linq;
    using System.Text;
    using Pelvera.DocKIT;
    using Pelvera.DocKIT.Controls;
    using LogManager = Logging.LogManager;
    using ResourceStrings = Resources.ResourceStrings;

    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        /// <summary>
        /// Decides which field kinds get no title entry in the builders' fallback branch. Term
        /// kinds are in the set, so a term field that has no TermDictionary entry gets no title
        /// entry either. includeExtraKind adds ExcludedFieldKind6: BuildColumnValues passes false
        /// and the other two builders pass true, so only BuildColumnValues can give a title entry
        /// to fields of that kind.
        /// </summary>
        private static bool IsExcludedKind(string kind, bool includeExtraKind)
        {
            // A null kind counts as not excluded, so such a field can still get a title entry.
            if (kind == null)
            {
                return false;
            }
            return (kind == ResourceStrings.ExcludedFieldKind1())
                || (kind == ResourceStrings.ExcludedFieldKind2())
                || (kind == ResourceStrings.ExcludedFieldKind3())
                || (kind == ResourceStrings.ManagedMetadataFieldKind())
                || (kind == ResourceStrings.TaxonomyMultiFieldKind())
                || (kind == ResourceStrings.ExcludedFieldKind4())
                || (kind == ResourceStrings.ExcludedFieldKind5())
                || (kind == ResourceStrings.DirectoryUserFieldKind())
                || (kind == ResourceStrings.PrincipalFieldKind())
                || (includeExtraKind && (kind == ResourceStrings.ExcludedFieldKind6()));
        }

        /// <summary>
        /// Converts the row values of the columns in MappedColumns. matched starts false and
        /// becomes true once a selected top-level field converts with an empty remainder. It is
        /// never set back to false, so after an outer exception a caller can see true alongside an
        /// empty result.
        /// </summary>
        private string BuildColumnValues(SharePointItem item, DataRow row, out bool matched)
        {
            StringBuilder builder = new StringBuilder();
            matched = false;
            BdcField field;
            MappingColumns mapping;
            bool flag;
            string sourceValue;
            string remainder;
            string mappedValue;
            string userDestination;
            string result;
            try
            {
                mapping = null;
                foreach (DataColumn column in this.MappedColumns)
                {
                    try
                    {
                        // Both are reset for each column, so a mapping found for an earlier column
                        // cannot lend its default or its user and domain handling to this one.
                        field = null;
                        mapping = null;
                        field = ColumnRegistry.ColumnFields[column];
                        // A column is used only when the registry gives it a field and that field
                        // is one of the registry's target fields.
                        if ((field == null) || !ColumnRegistry.TargetFields.Contains(field) || !this.MappedColumns.Contains(column))
                        {
                            continue;
                        }
                        // flag records whether the source text was read without an exception; if
                        // it was not, the column is logged by name and skipped, so it appends
                        // nothing.
                        flag = false;
                        sourceValue = string.Empty;
                        try
                        {
                            // In Real analysis mode, a source column with the target's own name is
                            // used directly and its text is not trimmed. mapping then stays null,
                            // so the whole default, user and domain block below is skipped for
                            // this column.
                            if ((AppConfig2.DateFormats.AnalysisMode == AnalysisModes.Real) && this.SourceTable.Columns.Contains(column.ColumnName))
                            {
                                sourceValue = row[column.ColumnName].ToString();
                            }
                            else
                            {
                                // Only the first mapping of the column-mapping type whose
                                // Destination equals the column name, ignoring case, counts. Its
                                // Source column's value is trimmed. If that Source column is
                                // absent, the value is empty but the mapping is still kept, so its
                                // default can apply.
                                foreach (MappingColumns columns2 in ImportSettings.ColumnMapping.Columns)
                                {
                                    if (string.Equals(columns2.type, ResourceStrings.ColumnMappingType(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(columns2.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mapping = columns2;
                                        if (this.SourceTable.Columns.Contains(columns2.Source))
                                        {
                                            sourceValue = row[columns2.Source].ToString().Trim();
                                            break;
                                        }
                                        sourceValue = "";
                                        break;
                                    }
                                }
                                // If the mapping gave nothing, the code falls back to a same-named
                                // source column, read untrimmed. Example: a mapped source value of
                                // three spaces trims to empty, so a same-named column holding " x
                                // " supplies " x ".
                                if (string.IsNullOrEmpty(sourceValue) && this.SourceTable.Columns.Contains(column.ColumnName))
                                {
                                    sourceValue = row[column.ColumnName.Trim()].ToString();
                                }
                            }
                            flag = true;
                        }
                        catch (Exception exception3)
                        {
                            flag = false;
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportProcessorLogSource(), ResourceStrings.SourceValueLogContext(), new object[] { exception3.Message, column.ColumnName });
                        }
                        if (!flag)
                        {
                            continue;
                        }
                        remainder = string.Empty;
                        // MapFieldValue returns the converted text and sets remainder; every
                        // matched check below requires that remainder to be empty.
                        mappedValue = item.MapFieldValue(field, sourceValue, out remainder);
                        // The block below runs when the first mapping produced a value, when the
                        // source was empty, or under the OnEmptyandError setting.
                        if (!string.IsNullOrEmpty(mappedValue) || string.IsNullOrEmpty(sourceValue) || (ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.OnEmptyandError))
                        {
                            // Example under OnEmptyandError: source "abc" converts to empty. The
                            // outer test passes because of the setting, and the inner test passes
                            // because mappedValue is empty, so a default of "Unknown" replaces
                            // "abc" and is converted again. Under OnEmpty the same row fails the
                            // outer test, so no default, user or domain mapping is tried.
                            if (mapping != null)
                            {
                                // A column default replaces an empty source value under the
                                // OnEmpty or OnEmptyandError setting, and a value that failed to
                                // map under OnEmptyandError. A default equal to the
                                // do-not-map marker leaves the source value and its mapping as
                                // they were.
                                if ((string.IsNullOrEmpty(sourceValue) && ((ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.OnEmpty) || (ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.OnEmptyandError))) || (string.IsNullOrEmpty(mappedValue) && (ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.OnEmptyandError)))
                                {
                                    if (!string.Equals(mapping.DefaultValue, ResourceStrings.DoNotMapValue(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        sourceValue = mapping.DefaultValue;
                                        mappedValue = item.MapFieldValue(field, sourceValue, out remainder);
                                    }
                                }
                                // The user mapping file is loaded into PermissionsSettings
                                // whenever this test passes, even for an empty source. The lookup
                                // itself needs a non-empty source, so it only remaps a value after
                                // its mapping or default produced text. The first entry whose
                                // Source equals the value, ignoring case, wins, and its
                                // Destination is converted in place of the earlier result.
                                // sourceValue keeps the original text.
                                if (!string.IsNullOrEmpty(mappedValue) || string.IsNullOrEmpty(sourceValue))
                                {
                                    this.PermissionsSettings = PermissionsMappingSettings.Load(AppConfig2.NtfsOptions.UserMappingFile, true, false);
                                    if ((this.PermissionsSettings != null) && !string.IsNullOrEmpty(sourceValue))
                                    {
                                        List<MappingUsers> usersList = this.PermissionsSettings.PermissionsMapping.UsersList;
                                        userDestination = string.Empty;
                                        foreach (MappingUsers users in usersList)
                                        {
                                            if (string.Equals(users.Source, sourceValue, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                userDestination = users.Destination;
                                                mappedValue = item.MapFieldValue(field, userDestination, out remainder);
                                                break;
                                            }
                                        }
                                    }
                                }
                                // Principal and directory-user fields then go through the domain
                                // mapping file, which replaces PermissionsSettings again. The
                                // domain step starts from sourceValue, not from the user-mapped
                                // destination, so a domain match overrides the user mapping
                                // result.
                                if ((field.Kind == ResourceStrings.PrincipalFieldKind()) || (field.Kind == ResourceStrings.DirectoryUserFieldKind()))
                                {
                                    if (!string.IsNullOrEmpty(mappedValue) || string.IsNullOrEmpty(sourceValue))
                                    {
                                        this.PermissionsSettings = PermissionsMappingSettings.Load(AppConfig2.NtfsOptions.DomainMappingFile, false, true);
                                        if ((this.PermissionsSettings != null) && !string.IsNullOrEmpty(sourceValue))
                                        {
                                            List<MappingDomains> domainsList = this.PermissionsSettings.PermissionsMapping.DomainsList;
                                            string destination = string.Empty;
                                            new global::Evaluation.DomainContext();
                                            // DomainHelper splits the source value into a domain
                                            // part and a login part. Only the domain part is
                                            // compared with the entries; the login part is reused
                                            // to build the new account text.
                                            string sourceDomainName = DomainHelper.GetDomainName(sourceValue);
                                            string sourceLoginName = DomainHelper.GetLoginName(sourceValue);
                                            foreach (MappingDomains domains2 in domainsList)
                                            {
                                                // An entry's Source may list several domains
                                                // separated by commas. Each is trimmed and compared
                                                // ignoring case, while the source domain name is not
                                                // trimmed here. The break leaves only the inner
                                                // loop, so a later entry naming the same domain
                                                // converts again and the last such entry decides.
                                                string[] strArray = domains2.Source.Split(new char[] { ',' });
                                                foreach (string domainName in strArray)
                                                {
                                                    if (string.Equals(domainName.Trim(), sourceDomainName, StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        // A destination containing a dot goes after the
                                                        // login, joined by UpnSeparator; any other
                                                        // destination goes before it, joined by
                                                        // DomainSeparator. Example: login L with
                                                        // "target.local" gives L, UpnSeparator,
                                                        // "target.local", and with "TARGET" gives "TARGET",
                                                        // DomainSeparator, L.
                                                        if (domains2.Destination.Contains('.'))
                                                        {
                                                            destination = string.Concat(sourceLoginName, ResourceStrings.UpnSeparator(), domains2.Destination);
                                                        }
                                                        else
                                                        {
                                                            destination = string.Concat(domains2.Destination, ResourceStrings.DomainSeparator(), sourceLoginName);
                                                        }
                                                        mappedValue = item.MapFieldValue(field, destination, out remainder);
                                                        break;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        // Without SpecificProperties every field is selected; with it, only fields
                        // whose Name is listed. When SpecificProperties is set, the checks below
                        // also accept disabled fields, because IsEnabled is only tested when
                        // SpecificProperties is null.
                        bool isSelected = false;
                        if (this.SpecificProperties == null)
                        {
                            isSelected = true;
                        }
                        else
                        {
                            isSelected = this.SpecificProperties.Properties.Contains(field.Name);
                        }
                        // This branch handles term fields that have an entry in the registry's
                        // term dictionary. A value that starts and ends with MultiValueDelimiter
                        // is split by SplitValues; any other value is split on ';'. For each term
                        // that TryMatchValue rejects, its trimmed out value is added to the
                        // collection held by ColumnRegistry, so the change outlasts this call.
                        if (((field.Kind == ResourceStrings.ManagedMetadataFieldKind()) || (field.Kind == ResourceStrings.TaxonomyMultiFieldKind())) && ColumnRegistry.TermDictionary.ContainsKey(field))
                        {
                            StringCollection termCollection = ColumnRegistry.TermDictionary[field];
                            string[] termValues = null;
                            if (sourceValue.StartsWith(ResourceStrings.MultiValueDelimiter()) && sourceValue.EndsWith(ResourceStrings.MultiValueDelimiter()))
                            {
                                termValues = ListValueSplitter.FieldNameEncoder.SplitValues(sourceValue);
                            }
                            else
                            {
                                termValues = sourceValue.Split(new char[] { ';' });
                            }
                            foreach (string termValue in termValues)
                            {
                                string matchedTerm = string.Empty;
                                if (!BdcField.TryMatchValue(termCollection, termValue, out matchedTerm))
                                {
                                    termCollection.Add(matchedTerm.Trim());
                                }
                            }
                            termValues = null;
                            // Here MultiValueDelimiter and surrounding blanks are stripped from
                            // the remainder first, so a remainder made only of delimiters still
                            // counts as empty. Only fields with an empty ParentName qualify.
                            if (isSelected && ((this.SpecificProperties != null) || field.IsEnabled) && (field.ParentName == string.Empty) && (remainder.Replace(ResourceStrings.MultiValueDelimiter(), "").Trim() == string.Empty))
                            {
                                matched = true;
                                builder.Append(string.Concat(ResourceStrings.NotMappedPrefix(), field.Title, ResourceStrings.NotMappedSuffix()));
                            }
                        }
                        else if (!IsExcludedKind(field.Kind, false))
                        {
                            if (isSelected && ((this.SpecificProperties != null) || field.IsEnabled) && (field.ParentName == string.Empty) && (remainder == string.Empty))
                            {
                                matched = true;
                                builder.Append(string.Concat(ResourceStrings.NotMappedPrefix(), field.Title, ResourceStrings.NotMappedSuffix()));
                            }
                        }
                        // Any non-empty converted value is appended, even for unselected, disabled
                        // or child fields; the selection checks only decide matched. One column
                        // can therefore add a title entry and then its value, in that order.
                        if (mappedValue != string.Empty)
                        {
                            builder.Append(string.Concat(mappedValue, ResourceStrings.ValueSeparator()));
                            if (isSelected && ((this.SpecificProperties != null) || field.IsEnabled) && (field.ParentName == string.Empty) && (remainder == string.Empty))
                            {
                                matched = true;
                            }
                        }
                    }
                    catch (Exception exception)
                    {
                        // A failure inside one column is logged without the column name, and the
                        // loop goes on. Text that column already appended stays in the builder.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportProcessorLogSource(), ResourceStrings.BuildColumnValuesLogContext(), exception.Message);
                    }
                }
                // An empty builder returns string.Empty, which is what ToString would give as
                // well.
                if (builder.Length == 0)
                {
                    result = string.Empty;
                }
                else
                {
                    result = builder.ToString();
                }
            }
            catch (Exception exception2)
            {
                // An error outside the per-column handling, such as while enumerating
                // MappedColumns, is logged and discards everything built so far.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportProcessorLogSource(), ResourceStrings.BuildColumnValuesOuterLogContext(), exception2.Message);
                return string.Empty;
            }
            return result;
        }

        /// <summary>
        /// Handles registry columns that are also in ExpressionColumns. Instead of row data, it
        /// converts the Source text of the matching mapping itself. No default, user or domain
        /// mapping applies here, and IsExcludedKind is called with true.
        /// </summary>
        private string BuildPlainColumnValues(SharePointItem item, bool ignoreExpressions, DataRow row, out bool matched)
        {
            StringBuilder builder = new StringBuilder();
            matched = false;
            BdcField field = null;
            string result;
            try
            {
                field = null;
                foreach (DataColumn column in ColumnRegistry.ColumnFields.Keys)
                {
                    try
                    {
                        field = null;
                        field = ColumnRegistry.ColumnFields[column];
                        if ((field == null) || !ColumnRegistry.TargetFields.Contains(field) || !this.ExpressionColumns.Contains(column))
                        {
                            continue;
                        }
                        bool flag = false;
                        string str = string.Empty;
                        string sourceValue = string.Empty;
                        try
                        {
                            // The first mapping whose Destination matches ends the search whatever
                            // its type. Its Source is used only when it is of the expression type
                            // and ignoreExpressions is false. Example: with ignoreExpressions
                            // true, every field is converted from an empty string.
                            foreach (MappingColumns columns in ImportSettings.ColumnMapping.Columns)
                            {
                                if (string.Equals(columns.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    if (ignoreExpressions || !string.Equals(columns.type, ResourceStrings.ExpressionMappingType(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        break;
                                    }
                                    sourceValue = columns.Source;
                                    str = sourceValue.Trim();
                                    break;
                                }
                            }
                            // An exception while reading the mapping list is logged with the
                            // column name, and the column is skipped.
                            flag = true;
                        }
                        catch (Exception exception2)
                        {
                            flag = false;
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportProcessorLogSource(), ResourceStrings.SourceValueLogContext(), new object[] { exception2.Message, column.ColumnName });
                        }
                        if (!flag)
                        {
                            continue;
                        }
                        string remainder = string.Empty;
                        // The trimmed expression text is passed to MapFieldValue as is.
                        string mappedValue = item.MapFieldValue(field, str, out remainder);
                        bool isSelected = false;
                        if (this.SpecificProperties == null)
                        {
                            isSelected = true;
                        }
                        else
                        {
                            isSelected = this.SpecificProperties.Properties.Contains(field.Name);
                        }
                        // This is the same term handling as in BuildColumnValues, applied to the
                        // expression text str. Rejected terms are again added to the registry's
                        // shared collection.
                        if (((field.Kind == ResourceStrings.ManagedMetadataFieldKind()) || (field.Kind == ResourceStrings.TaxonomyMultiFieldKind())) && ColumnRegistry.TermDictionary.ContainsKey(field))
                        {
                            StringCollection termCollection = ColumnRegistry.TermDictionary[field];
                            string[] termValues = null;
                            if (str.StartsWith(ResourceStrings.MultiValueDelimiter()) && str.EndsWith(ResourceStrings.MultiValueDelimiter()))
                            {
                                termValues = ListValueSplitter.FieldNameEncoder.SplitValues(str);
                            }
                            else
                            {
                                termValues = str.Split(new char[] { ';' });
                            }
                            foreach (string termValue in termValues)
                            {
                                string matchedTerm = string.Empty;
                                if (!BdcField.TryMatchValue(termCollection, termValue, out matchedTerm))
                                {
                                    termCollection.Add(matchedTerm.Trim());
                                }
                            }
                            termValues = null;
                            if (isSelected && ((this.SpecificProperties != null) || field.IsEnabled) && (field.ParentName == string.Empty) && (remainder.Replace(ResourceStrings.MultiValueDelimiter(), "").Trim() == string.Empty))
                            {
                                matched = true;
                                builder.Append(string.Concat(ResourceStrings.NotMappedPrefix(), field.Title, ResourceStrings.NotMappedSuffix()));
                            }
                        }
                        else if (!IsExcludedKind(field.Kind, true))
                        {
                            if (isSelected && ((this.SpecificProperties != null) || field.IsEnabled) && (field.ParentName == string.Empty) && (remainder == string.Empty))
                            {
                                matched = true;
                                builder.Append(string.Concat(ResourceStrings.NotMappedPrefix(), field.Title, ResourceStrings.NotMappedSuffix()));
                            }
                        }
                        // As in the other builders, a non-empty value is appended whatever the
                        // selection; only matched depends on it.
                        if (mappedValue != string.Empty)
                        {
                            builder.Append(string.Concat(mappedValue, ResourceStrings.ValueSeparator()));
                            if (isSelected && ((this.SpecificProperties != null) || field.IsEnabled) && (field.ParentName == string.Empty) && (remainder == string.Empty))
                            {
                                matched = true;
                            }
                        }
                    }
                    catch (Exception exception)
                    {
                        // A per-column failure is logged, and the remaining columns are still
                        // processed.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportProcessorLogSource(), ResourceStrings.BuildPlainColumnValuesLogContext(), exception.Message);
                    }
                }
                if (builder.Length == 0)
                {
                    result = string.Empty;
                }
                else
                {
                    result = builder.ToString();
                }
            }
            catch (Exception exception3)
            {
                // An outer failure is logged and returns an empty string; matched keeps any true
                // already set.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportProcessorLogSource(), ResourceStrings.BuildValuesOuterLogContext(), exception3.Message);
                return string.Empty;
            }
            return result;
        }

        /// <summary>
        /// Handles registry columns that are also in ManagedMetadataColumns. The value to convert
        /// comes from ProcessTable, called with the trimmed mapping Source, the row and tableName.
        /// It then goes through defaults, user mapping and domain mapping, which differ from
        /// BuildColumnValues as noted below.
        /// </summary>
        private string BuildTemplatedColumnValues(SharePointItem item, bool ignoreExpressions, DataRow row, out bool matched, string tableName)
        {
            StringBuilder builder = new StringBuilder();
            matched = false;
            MappingColumns mapping = null;
            BdcField field = null;
            string result;
            try
            {
                mapping = null;
                field = null;
                foreach (DataColumn column in ColumnRegistry.ColumnFields.Keys)
                {
                    try
                    {
                        field = null;
                        // Both are reset for each column, so a default is taken only from this
                        // column's own mapping.
                        mapping = null;
                        field = ColumnRegistry.ColumnFields[column];
                        if ((field == null) || !ColumnRegistry.TargetFields.Contains(field) || !this.ManagedMetadataColumns.Contains(column))
                        {
                            continue;
                        }
                        bool flag = false;
                        string str = string.Empty;
                        string sourceKeyword = string.Empty;
                        string analysisResult = string.Empty;
                        string destination = string.Empty;
                        try
                        {
                            foreach (MappingColumns columns2 in ImportSettings.ColumnMapping.Columns)
                            {
                                // Only the first mapping of the managed-metadata type whose
                                // Destination matches the column, ignoring case, is used. A column
                                // without one keeps str empty.
                                if (string.Equals(columns2.type, ResourceStrings.ManagedMetadataMappingType(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(columns2.Destination, column.ColumnName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    mapping = columns2;
                                    sourceKeyword = columns2.Source;
                                    analysisResult = this.ProcessTable(sourceKeyword.Trim(), row, tableName, false, out destination);
                                    str = analysisResult.ToString().Trim();
                                    // When ProcessTable sets a non-empty destination, the builder
                                    // gets DestinationMarkerStart, the mapping's Destination name,
                                    // DestinationMarkerSeparator and that destination, with no
                                    // trailing separator. This text comes before anything else
                                    // this column appends.
                                    if (string.IsNullOrEmpty(destination))
                                    {
                                        break;
                                    }
                                    builder.Append(string.Concat(ResourceStrings.DestinationMarkerStart(), columns2.Destination, ResourceStrings.DestinationMarkerSeparator(), destination));
                                    break;
                                }
                            }
                            flag = true;
                        }
                        catch (Exception exception2)
                        {
                            // An exception in ProcessTable or in the mapping scan is logged with
                            // the column name, and the column is skipped.
                            flag = false;
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportProcessorLogSource(), ResourceStrings.SourceValueLogContext(), new object[] { exception2.Message, column.ColumnName });
                        }
                        if (!flag)
                        {
                            continue;
                        }
                        string remainder = string.Empty;
                        string mappedValue = item.MapFieldValue(field, str, out remainder);
                        if (!string.IsNullOrEmpty(mappedValue) || string.IsNullOrEmpty(str))
                        {
                            // Unlike BuildColumnValues, the default applies only under OnEmpty and
                            // not under OnEmptyandError, and only to an empty value. mapping is
                            // reset per column, so a column without its own match has no default.
                            if ((mapping != null) && string.IsNullOrEmpty(str) && (ImportSettings.MappingColumns.DefaultType == AlternatevlaueType.OnEmpty) && !string.Equals(mapping.DefaultValue, ResourceStrings.DoNotMapValue(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                str = mapping.DefaultValue;
                                mappedValue = item.MapFieldValue(field, str, out remainder);
                            }
                        }
                        // Unlike BuildColumnValues, this user step does not need a column mapping,
                        // so it also runs for columns without one. The user file is reloaded into
                        // PermissionsSettings for each such column, while the lookup still needs a
                        // non-empty str.
                        if (!string.IsNullOrEmpty(mappedValue) || string.IsNullOrEmpty(str))
                        {
                            this.PermissionsSettings = PermissionsMappingSettings.Load(AppConfig2.NtfsOptions.UserMappingFile, true, false);
                            if ((this.PermissionsSettings != null) && !string.IsNullOrEmpty(str))
                            {
                                List<MappingUsers> usersList = this.PermissionsSettings.PermissionsMapping.UsersList;
                                string userDestination = string.Empty;
                                foreach (MappingUsers users in usersList)
                                {
                                    if (string.Equals(users.Source, str, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        userDestination = users.Destination;
                                        mappedValue = item.MapFieldValue(field, userDestination, out remainder);
                                        break;
                                    }
                                }
                            }
                        }
                        // The domain step likewise runs without a column mapping. Both the entry
                        // domains and the source domain name are trimmed before comparing. As
                        // before, the break ends only the inner loop, so the last matching entry
                        // decides.
                        if ((field.Kind == ResourceStrings.PrincipalFieldKind()) || (field.Kind == ResourceStrings.DirectoryUserFieldKind()))
                        {
                            if (!string.IsNullOrEmpty(mappedValue) || string.IsNullOrEmpty(str))
                            {
                                this.PermissionsSettings = PermissionsMappingSettings.Load(AppConfig2.NtfsOptions.DomainMappingFile, false, true);
                                if ((this.PermissionsSettings != null) && !string.IsNullOrEmpty(str))
                                {
                                    List<MappingDomains> domainsList = this.PermissionsSettings.PermissionsMapping.DomainsList;
                                    string accountName = string.Empty;
                                    new global::Evaluation.DomainContext();
                                    string sourceDomainName = DomainHelper.GetDomainName(str);
                                    string sourceLoginName = DomainHelper.GetLoginName(str);
                                    foreach (MappingDomains domains2 in domainsList)
                                    {
                                        foreach (string domainName in domains2.Source.Split(new char[] { ',' }))
                                        {
                                            if (string.Equals(domainName.Trim(), sourceDomainName.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (domains2.Destination.Contains('.'))
                                                {
                                                    accountName = string.Concat(sourceLoginName, ResourceStrings.UpnSeparator(), domains2.Destination);
                                                }
                                                else
                                                {
                                                    accountName = string.Concat(domains2.Destination, ResourceStrings.DomainSeparator(), sourceLoginName);
                                                }
                                                mappedValue = item.MapFieldValue(field, accountName, out remainder);
                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        // Selection works as in the other builders: everything is selected when
                        // SpecificProperties is null, and the IsEnabled test applies only then.
                        bool isSelected = false;
                        if (this.SpecificProperties == null)
                        {
                            isSelected = true;
                        }
                        else
                        {
                            isSelected = this.SpecificProperties.Properties.Contains(field.Name);
                        }
                        // This is the same term handling, applied to the ProcessTable result or
                        // the default that replaced it. Rejected terms are added to the registry's
                        // collection.
                        if (((field.Kind == ResourceStrings.ManagedMetadataFieldKind()) || (field.Kind == ResourceStrings.TaxonomyMultiFieldKind())) && ColumnRegistry.TermDictionary.ContainsKey(field))
                        {
                            StringCollection termCollection = ColumnRegistry.TermDictionary[field];
                            string[] termValues = null;
                            if (str.StartsWith(ResourceStrings.MultiValueDelimiter()) && str.EndsWith(ResourceStrings.MultiValueDelimiter()))
                            {
                                termValues = ListValueSplitter.FieldNameEncoder.SplitValues(str);
                            }
                            else
                            {
                                termValues = str.Split(new char[] { ';' });
                            }
                            foreach (string termValue in termValues)
                            {
                                string matchedTerm = string.Empty;
                                if (!BdcField.TryMatchValue(termCollection, termValue, out matchedTerm))
                                {
                                    termCollection.Add(matchedTerm.Trim());
                                }
                            }
                            termValues = null;
                            if (isSelected && ((this.SpecificProperties != null) || field.IsEnabled) && (field.ParentName == string.Empty) && (remainder.Replace(ResourceStrings.MultiValueDelimiter(), "").Trim() == string.Empty))
                            {
                                matched = true;
                                builder.Append(string.Concat(ResourceStrings.NotMappedPrefix(), field.Title, ResourceStrings.NotMappedSuffix()));
                            }
                        }
                        else if (!IsExcludedKind(field.Kind, true))
                        {
                            if (isSelected && ((this.SpecificProperties != null) || field.IsEnabled) && (field.ParentName == string.Empty) && (remainder == string.Empty))
                            {
                                matched = true;
                                builder.Append(string.Concat(ResourceStrings.NotMappedPrefix(), field.Title, ResourceStrings.NotMappedSuffix()));
                            }
                        }
                        // A non-empty value is appended with ValueSeparator after any destination
                        // marker and title entry for the same column.
                        if (mappedValue != string.Empty)
                        {
                            builder.Append(string.Concat(mappedValue, ResourceStrings.ValueSeparator()));
                            if (isSelected && ((this.SpecificProperties != null) || field.IsEnabled) && (field.ParentName == string.Empty) && (remainder == string.Empty))
                            {
                                matched = true;
                            }
                        }
                    }
                    catch (Exception exception)
                    {
                        // A per-column failure is logged, and anything that column already
                        // appended stays in the builder.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportProcessorLogSource(), ResourceStrings.BuildTemplatedColumnValuesLogContext(), exception.Message);
                    }
                }
                if (builder.Length == 0)
                {
                    result = string.Empty;
                }
                else
                {
                    result = builder.ToString();
                }
            }
            catch (Exception exception3)
            {
                // An outer failure is logged and returns an empty string; matched keeps any true
                // already set.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImportProcessorLogSource(), ResourceStrings.BuildValuesOuterLogContext(), exception3.Message);
                return string.Empty;
            }
            return result;
        }
    }
}
