/*
 * Turns the export rules into filter query text and prepares the result table's columns.
 * ExpandDateRules rewrites rules that name a relative date range into fixed from/to or single-day
 * conditions from ComputeDateRange, and stores all the rules, joined, in SiteTitle.
 * EnsureDataColumns adds a typed column to ResultTable for each selected field that matches one of
 * ExportConfig's field mappings. BuildFilterQuery and BuildFilterQueryForVersion run the same
 * loop: add default rules once, expand the rules with ExpandMetadataRules, resolve each sub-rule's
 * field against the mappings, check its type with MatchesFieldType, and append the built condition
 * to the rule's InternalRule. The joined rules go to FolderFilter or ItemFilter respectively,
 * while UseDefaults, ConditionText and ConditionHint are shared and record fields that are missing
 * or whose type does not match.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.ComponentModel;
using System.Resources;
using System.Globalization;
using System.Linq;
using System.Xml.Serialization;
using Pelvera.SharePoint.Remoting;
using Pelvera.SPListX.Exporting.Model;


namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        #region METADATA CONDITIONS

        /// <summary>
        /// Rewrites in place each rule whose InternalRule holds the date-range token, replacing it
        /// with a condition over concrete dates from ComputeDateRange. It then joins the
        /// InternalRule of every rule, changed or not, each followed by the separator, and stores
        /// the trimmed text in SiteTitle. Because the rule objects are changed, the caller's list
        /// keeps the expanded text afterwards. Any exception is logged and swallowed: SiteTitle
        /// keeps its old value, and rules already rewritten stay rewritten.
        /// </summary>
        private void ExpandDateRules(System.Collections.Generic.List<Pelvera.SPListX.Exporting.Model.ExportRules> rules)
        {
            try
            {
                System.Text.StringBuilder builder = new System.Text.StringBuilder();
                foreach (Pelvera.SPListX.Exporting.Model.ExportRules rule in rules)
                {
                    // A rule with a null or empty InternalRule is not parsed, but it is still
                    // appended below, adding only a separator.
                    if (!string.IsNullOrEmpty(rule.InternalRule))
                    {
                        // The relation is everything before the first field-start marker, and the
                        // field name is the trimmed text between that marker and the first
                        // field-end marker. Both markers are looked up before the date token is
                        // checked, so every non-empty rule needs them. If one is missing, IndexOf
                        // returns -1, Substring throws, and the catch ends processing of all
                        // remaining rules.
                        int fieldStart = rule.InternalRule.IndexOf(ExportStrings.FieldStart());
                        int fieldEnd = rule.InternalRule.IndexOf(ExportStrings.FieldEnd());
                        string relation = rule.InternalRule.Substring(0, fieldStart);
                        string fieldName = rule.InternalRule.Substring(fieldStart + 1, fieldEnd - (fieldStart + 1)).Trim();
                        // Only rules that contain the date-range token are rewritten. All others
                        // keep their InternalRule as it is.
                        if (rule.InternalRule.Contains(ExportStrings.DateRangeToken()))
                        {
                            // The range label is read from DisplayRule: the text after its last
                            // field-start marker, without the final character. For example, a
                            // DisplayRule of length 20 whose last marker is at index 10 gives the
                            // 8 characters at indexes 11 through 18. If there is no marker,
                            // LastIndexOf gives -1 and the label is the whole string except its
                            // last character.
                            string rangeName = rule.DisplayRule.Substring(
                                rule.DisplayRule.LastIndexOf(ExportStrings.FieldStart()) + 1,
                                (rule.DisplayRule.Length - 1) - (rule.DisplayRule.LastIndexOf(ExportStrings.FieldStart()) + 1));
                            DateTime startDate;
                            DateTime endDate;
                            string expanded;
                            // Each label is compared using invariant culture, ignoring case. A
                            // label that matches none of the eight branches leaves InternalRule
                            // untouched, date token included.
                            if (string.Equals(rangeName, ExportStrings.ThisWeekLabel(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                ComputeDateRange(DateRangeEnum.WithinThisWeek, out startDate, out endDate);
                                // Range forms name the field twice: a from-operator with the start
                                // date, RangeJoin, then a to-operator with the end date, closed by
                                // ClosingText. ToShortDateString formats the dates in the current
                                // thread culture, so the text depends on the machine's regional
                                // settings.
                                expanded = relation + ExportStrings.FieldStart() + fieldName + ExportStrings.RangeFromOperator() + startDate.ToShortDateString() +
                                        ExportStrings.RangeJoin() + fieldName + ExportStrings.RangeToOperator() + endDate.ToShortDateString() + ExportStrings.ClosingText();
                                // The rewritten text replaces InternalRule on the rule object
                                // itself, so it is what gets appended below and what the caller
                                // sees.
                                rule.InternalRule = expanded;
                            }
                            else if (string.Equals(rangeName, ExportStrings.ThisMonthLabel(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Same range form as the week case, with the bounds
                                // ComputeDateRange returns for the current month.
                                ComputeDateRange(DateRangeEnum.WithinThisMonth, out startDate, out endDate);
                                expanded = relation + ExportStrings.FieldStart() + fieldName + ExportStrings.RangeFromOperator() + startDate.ToShortDateString() +
                                        ExportStrings.RangeJoin() + fieldName + ExportStrings.RangeToOperator() + endDate.ToShortDateString() + ExportStrings.ClosingText();
                                rule.InternalRule = expanded;
                            }
                            else if (string.Equals(rangeName, ExportStrings.LastWeekLabel(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Same range form, with the bounds ComputeDateRange returns for
                                // the previous week.
                                ComputeDateRange(DateRangeEnum.WithinLastWeek, out startDate, out endDate);
                                expanded = relation + ExportStrings.FieldStart() + fieldName + ExportStrings.RangeFromOperator() + startDate.ToShortDateString() +
                                        ExportStrings.RangeJoin() + fieldName + ExportStrings.RangeToOperator() + endDate.ToShortDateString() + ExportStrings.ClosingText();
                                rule.InternalRule = expanded;
                            }
                            else if (string.Equals(rangeName, ExportStrings.LastMonthLabel(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Same range form, with the bounds ComputeDateRange returns for
                                // the previous month.
                                ComputeDateRange(DateRangeEnum.WithinLastMonth, out startDate, out endDate);
                                expanded = relation + ExportStrings.FieldStart() + fieldName + ExportStrings.RangeFromOperator() + startDate.ToShortDateString() +
                                        ExportStrings.RangeJoin() + fieldName + ExportStrings.RangeToOperator() + endDate.ToShortDateString() + ExportStrings.ClosingText();
                                rule.InternalRule = expanded;
                            }
                            else if (string.Equals(rangeName, ExportStrings.TodayLabel(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                ComputeDateRange(DateRangeEnum.ChangedOnToday, out startDate, out endDate);
                                // The single-day forms write one on-date condition: relation,
                                // field-start marker, field name, OnDateOperator and endDate's
                                // short date, then ClosingText. startDate does not appear in the
                                // text.
                                expanded = relation + ExportStrings.FieldStart() + fieldName + ExportStrings.OnDateOperator() + endDate.ToShortDateString() + ExportStrings.ClosingText();
                                rule.InternalRule = expanded;
                            }
                            else if (string.Equals(rangeName, ExportStrings.YesterdayLabel(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Same single-day form as today, using the end date
                                // ComputeDateRange returns for yesterday.
                                ComputeDateRange(DateRangeEnum.ChangedOnYesterday, out startDate, out endDate);
                                expanded = relation + ExportStrings.FieldStart() + fieldName + ExportStrings.OnDateOperator() + endDate.ToShortDateString() + ExportStrings.ClosingText();
                                rule.InternalRule = expanded;
                            }
                            else if (string.Equals(rangeName, ExportStrings.LastOneWeekLabel(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Range form again, with the bounds ComputeDateRange returns for
                                // the one-week span.
                                ComputeDateRange(DateRangeEnum.LastOneWeek, out startDate, out endDate);
                                expanded = relation + ExportStrings.FieldStart() + fieldName + ExportStrings.RangeFromOperator() + startDate.ToShortDateString() +
                                        ExportStrings.RangeJoin() + fieldName + ExportStrings.RangeToOperator() + endDate.ToShortDateString() + ExportStrings.ClosingText();
                                rule.InternalRule = expanded;
                            }
                            else if (string.Equals(rangeName, ExportStrings.LastTwoWeeksLabel(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Range form again, with the bounds ComputeDateRange returns for
                                // the two-week span.
                                ComputeDateRange(DateRangeEnum.LastTwoWeek, out startDate, out endDate);
                                expanded = relation + ExportStrings.FieldStart() + fieldName + ExportStrings.RangeFromOperator() + startDate.ToShortDateString() +
                                        ExportStrings.RangeJoin() + fieldName + ExportStrings.RangeToOperator() + endDate.ToShortDateString() + ExportStrings.ClosingText();
                                rule.InternalRule = expanded;
                            }
                        }
                    }
                    // Every rule is appended in list order, each followed by the separator, so the
                    // joined text keeps the rules' order.
                    builder.Append(rule.InternalRule + ExportStrings.Separator());
                }

                // Trim removes only leading and trailing white space from the joined text. With an
                // empty rule list, SiteTitle becomes an empty string.
                SiteTitle = builder.ToString().Trim();
            }
            catch (System.Exception ex)
            {
                // Only the exception message is logged, under the date-rules source and title. The
                // method then returns normally.
                Logging.ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.DateRulesLogSource(), ExportStrings.ExpandDateRulesLogTitle(), ex.Message);
            }
        }

        /// <summary>
        /// Adds to ResultTable one column per field mapping whose display name matches a selected
        /// field in ExportSettings.FieldNameCollection. The column takes the mapping's internal
        /// name and a type taken from the mapping's field type. It does nothing when ResultTable is
        /// null. Existing columns are never replaced or retyped, so calling it again adds only
        /// columns that are not there yet. It also renames display names in the settings collection
        /// in place, and those names persist after the call.
        /// </summary>
        private void EnsureDataColumns()
        {
            try
            {
                if (ResultTable != null)
                {
                    foreach (Pelvera.SPListX.Exporting.Model.FieldNameCollection item in ExportSettings.FieldNameCollection)
                    {
                        // A selected field named SourceFieldName (ignoring case) is renamed to
                        // TargetFieldName in the settings before the mappings are matched, so the
                        // column is created for the target field.
                        if (string.Equals(item.DisplayName, ExportStrings.SourceFieldName(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            item.DisplayName = ExportStrings.TargetFieldName();
                        }
                        // A display name equal to any of the five name aliases or ExtraName is
                        // replaced by the display name of the mapping whose internal name is
                        // NameFieldKey. If no such mapping exists, the name is kept and is then
                        // matched against the mappings as it is.
                        if (string.Equals(item.DisplayName, ExportStrings.NameAlias1(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(item.DisplayName, ExportStrings.NameAlias2(), StringComparison.InvariantCultureIgnoreCase) ||
                            string.Equals(item.DisplayName, ExportStrings.NameAlias3(), StringComparison.InvariantCultureIgnoreCase) ||
                            string.Equals(item.DisplayName, ExportStrings.NameAlias4(), StringComparison.InvariantCultureIgnoreCase) ||
                            string.Equals(item.DisplayName, ExportStrings.NameAlias5(), StringComparison.InvariantCultureIgnoreCase) ||
                            string.Equals(item.DisplayName, ExportStrings.ExtraName(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (ExportConfig.GetFieldMappings().FindByInternalName(ExportStrings.NameFieldKey()) != null)
                            {
                                item.DisplayName = ExportConfig.GetFieldMappings().FindByInternalName(ExportStrings.NameFieldKey()).GetDisplayName();
                            }
                        }
                        // Every mapping is scanned and the loop does not stop at the first match.
                        // Two mappings whose display names match the item, ignoring case,
                        // therefore each add a column, provided their internal names differ.
                        foreach (FieldMapping mapping in ExportConfig.GetFieldMappings())
                        {
                            // The mapping whose internal name equals ExcludedFieldName never gets
                            // a column. The Columns.Contains check keeps Add from throwing on a
                            // name that already exists.
                            if (string.Equals(item.DisplayName, mapping.GetDisplayName(), StringComparison.InvariantCultureIgnoreCase) &&
                                mapping.GetInternalName() != ExportStrings.ExcludedFieldName() && !ResultTable.Columns.Contains(mapping.GetInternalName()))
                            {
                                // The field type is compared with == (ordinal, case-sensitive),
                                // unlike the display names above. DateTimeType gives a DateTime
                                // column, the three number types give a double column, and any
                                // other type gives a string column.
                                if (mapping.GetFieldType() == ExportStrings.DateTimeType())
                                {
                                    ResultTable.Columns.Add(new System.Data.DataColumn(mapping.GetInternalName(), typeof(System.DateTime)));
                                }
                                else if (mapping.GetFieldType() == ExportStrings.NumberType())
                                {
                                    ResultTable.Columns.Add(new System.Data.DataColumn(mapping.GetInternalName(), typeof(double)));
                                }
                                else if (mapping.GetFieldType() == ExportStrings.NumberType2())
                                {
                                    ResultTable.Columns.Add(new System.Data.DataColumn(mapping.GetInternalName(), typeof(double)));
                                }
                                else if (mapping.GetFieldType() == ExportStrings.NumberType3())
                                {
                                    ResultTable.Columns.Add(new System.Data.DataColumn(mapping.GetInternalName(), typeof(double)));
                                }
                                else
                                {
                                    ResultTable.Columns.Add(new System.Data.DataColumn(mapping.GetInternalName(), typeof(string)));
                                }
                            }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // A failure is logged and swallowed. Columns added before it stay in ResultTable,
                // and renamed display names stay changed.
                Logging.ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.FilterLogSource(), ExportStrings.EnsureColumnsLogTitle(), ex.Message);
            }
        }

        /// <summary>
        /// Builds the folder filter. It expands the rules, then for each rule that has sub-rules
        /// finds the first mapping with the sub-rule's display name, checks the type, builds one
        /// condition and appends it to the rule's InternalRule. The InternalRule of every rule is
        /// joined into FolderFilter. UseDefaults is set before the loop and cleared by any type
        /// mismatch or missing field. ConditionText and ConditionHint hold the messages for those
        /// cases. Exceptions are logged, not thrown.
        /// </summary>
        private void BuildFilterQuery(System.Collections.Generic.List<Pelvera.SPListX.Exporting.Model.ExportRules> rules)
        {
            // ItemFilter is cleared as well as FolderFilter. Running this after
            // BuildFilterQueryForVersion therefore discards the item filter that method built.
            ItemFilter = "";
            FolderFilter = "";
            // missingCount chooses between the single-field and the multi-field message.
            // missingFields gathers the names of the fields not found.
            int missingCount = 0;
            string condition = string.Empty;
            string missingFields = string.Empty;
            Pelvera.SPListX.Exporting.Model.MetadataSubRules subRule;
            bool fieldFound = false;
            System.Text.StringBuilder builder = new System.Text.StringBuilder();
            // Leading '(' and ')' characters are stripped from InternalRule before a condition is
            // appended to it.
            char[] brackets = new char[] { '(', ')' };
            // Both strings are compared with the whole original InternalRule, not searched for
            // inside it.
            string relationSuffix = ExportStrings.RelationSuffix();
            string groupEnd = ExportStrings.GroupEnd();
            string nameFieldDisplayName = string.Empty;
            try
            {
                // appendCustomCamlQuery is a one-shot flag. AddDefaultRules runs once and the flag
                // is then cleared, so whichever of the two builders runs first adds the defaults
                // and the other does not.
                if (ExportSettings.appendCustomCamlQuery)
                {
                    AddDefaultRules();
                    ExportSettings.appendCustomCamlQuery = false;
                }
                // The loop runs over the list returned by ExpandMetadataRules, not over the
                // argument itself.
                System.Collections.Generic.List<Pelvera.SPListX.Exporting.Model.ExportRules> expandedRules = ExpandMetadataRules(rules);
                // With an empty expanded list, the loop does not run: UseDefaults stays true and
                // FolderFilter stays empty.
                UseDefaults = true;
                foreach (Pelvera.SPListX.Exporting.Model.ExportRules rule in expandedRules)
                {
                    // A rule without SubRules skips all field resolution and is appended to the
                    // filter exactly as it is.
                    if (rule.SubRules != null)
                    {
                        // A sub-rule named by a name alias, or with internal name NameFieldKey,
                        // takes the display name of the NameFieldKey mapping. If no such mapping
                        // exists, the value left by an earlier rule in this call, or an empty
                        // string, is assigned instead.
                        if (string.Equals(rule.SubRules.DisplayName, ExportStrings.NameAlias1(),
                            StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(rule.SubRules.DisplayName, ExportStrings.NameAlias2(),
                                StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(rule.SubRules.DisplayName, ExportStrings.NameAlias1(),
                                StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(rule.SubRules.InternalName, ExportStrings.NameFieldKey(),
                                StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (ExportConfig.GetFieldMappings().FindByInternalName(ExportStrings.NameFieldKey()) != null)
                            {
                                nameFieldDisplayName = ExportConfig.GetFieldMappings().FindByInternalName(ExportStrings.NameFieldKey()).GetDisplayName();
                            }
                            rule.SubRules.DisplayName = nameFieldDisplayName;
                        }
                        // fieldFound is reset for each rule. It is set as soon as any mapping has
                        // the same display name, whether or not the type matches.
                        fieldFound = false;
                        foreach (FieldMapping mapping in
                            ExportConfig.GetFieldMappings())
                        {
                            // The first mapping whose display name matches, ignoring case, decides
                            // the outcome. Both the build branch and the mismatch branch break, so
                            // later mappings with the same display name are never tried.
                            if (string.Equals(mapping.GetDisplayName(), rule.SubRules.DisplayName,
                                StringComparison.InvariantCultureIgnoreCase))
                            {
                                fieldFound = true;
                                // MatchesFieldType compares the mapping's field type with the
                                // sub-rule's type. When it returns false, no condition is built
                                // and the rule's text is left unchanged.
                                if (MatchesFieldType(mapping.GetFieldType(), rule.SubRules.Type))
                                {
                                    subRule = rule.SubRules;
                                    // The mapping's exact display name and its internal name are
                                    // written back into the sub-rule. Every condition below names
                                    // the field by its internal name.
                                    subRule.DisplayName = mapping.GetDisplayName();
                                    subRule.InternalName = mapping.GetInternalName();
                                    string relation = subRule.Relation;
                                    string originalRule = rule.InternalRule;
                                    // originalRule keeps the untrimmed text for the two
                                    // whole-string comparisons below. InternalRule itself loses
                                    // its leading brackets; for example "((" becomes an empty
                                    // string.
                                    rule.InternalRule = rule.InternalRule.TrimStart(brackets);
                                    // Only when the whole original InternalRule equals
                                    // relationSuffix is the suffix also added to the relation
                                    // placed in front of the condition.
                                    if (string.Equals(originalRule, relationSuffix))
                                    {
                                        relation += relationSuffix;
                                    }
                                    // The two no-value operators take no value: the condition is
                                    // the relation, field-start marker, internal name,
                                    // OperatorPrefix and the operator.
                                    if (subRule.Operator == ExportStrings.NoValueOperator1() || subRule.Operator == ExportStrings.NoValueOperator2())
                                    {
                                        condition = relation + ExportStrings.FieldStart() + rule.SubRules.InternalName + ExportStrings.OperatorPrefix() +
                                              rule.SubRules.Operator;
                                    }
                                    else if (subRule.Operator == ExportStrings.StartsWithOperator())
                                    {
                                        // Starts-with puts the wildcard after the value, and the
                                        // value plus wildcard pass through ValueFormatter
                                        // together.
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.MatchOperator() +
                                             FieldNameResolver.ValueFormatter.Format(
                                                 subRule.Value + ExportStrings.Wildcard());
                                    }
                                    else if (subRule.Operator == ExportStrings.EndsWithOperator())
                                    {
                                        // Ends-with puts the wildcard before the value and formats
                                        // the two together.
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.MatchOperator() +
                                             FieldNameResolver.ValueFormatter.Format(
                                                 ExportStrings.Wildcard() + subRule.Value);
                                    }
                                    else if (subRule.Operator == ExportStrings.ContainsOperator())
                                    {
                                        // For the seven multi types and the lookup type, a
                                        // contains filter can hold several values.
                                        if (subRule.Type == ExportStrings.MultiType1() || subRule.Type == ExportStrings.MultiType2() ||
                                            subRule.Type == ExportStrings.MultiType3() || subRule.Type == ExportStrings.MultiType4() ||
                                            subRule.Type == ExportStrings.MultiType5() || subRule.Type == ExportStrings.LookupType() ||
                                            subRule.Type == ExportStrings.MultiType6() || subRule.Type == ExportStrings.MultiType7())
                                        {
                                            condition = string.Empty;
                                            // The value is split on ';', and each non-empty piece
                                            // becomes its own contains-condition followed by
                                            // AndJoin. For example, "a;;b" gives the pieces "a",
                                            // "" and "b"; the empty piece is skipped, so two
                                            // conditions are built.
                                            string[] values = subRule.Value.Split(new char[] { ';' });
                                            if (values.Length > 0)
                                            {
                                                foreach (string value in values)
                                                {
                                                    if (!string.IsNullOrEmpty(value))
                                                    {
                                                        condition = condition + relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.MatchOperator() +
                                                              FieldNameResolver.ValueFormatter.Format(
                                                                  ExportStrings.Wildcard() + value + ExportStrings.Wildcard()) + ExportStrings.AndJoin();
                                                    }
                                                }
                                            }
                                            condition = condition.TrimEnd(new char[] { 'a', 'n', 'd', ' ' });
                                        }
                                        else
                                        {
                                            // Any other type gets a single contains-condition with
                                            // a wildcard on both sides of the whole value.
                                            condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.MatchOperator() +
                                                 FieldNameResolver.ValueFormatter.Format(
                                                     ExportStrings.Wildcard() + subRule.Value + ExportStrings.Wildcard());
                                        }
                                    }
                                    else if (subRule.Operator == ExportStrings.ExcludeOperator())
                                    {
                                        // The exclude operator starts with NegatedFieldStart
                                        // instead of FieldStart and wraps the value in
                                        // ExcludePrefix and ExcludeSuffix before formatting.
                                        condition = relation + ExportStrings.NegatedFieldStart() + subRule.InternalName + ExportStrings.MatchOperator() +
                                          FieldNameResolver.ValueFormatter.Format(
                                                ExportStrings.ExcludePrefix() + subRule.Value + ExportStrings.ExcludeSuffix());
                                    }
                                    else if (subRule.Type == ExportStrings.DateTimeType())
                                    {
                                        System.DateTime dateValue = System.DateTime.MinValue;
                                        // If parsing fails, TryParse sets dateValue to
                                        // DateTime.MinValue, and the condition is built with that
                                        // date rather than being skipped. The value is read as UTC
                                        // in the invariant culture, and only the date part is
                                        // kept. The DateTime is written through its
                                        // invariant-culture ToString.
                                        System.DateTime.TryParse(subRule.Value, CultureInfo.InvariantCulture,
                                            DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal,
                                            out dateValue);
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.OperatorPrefix() + subRule.Operator +
                                              ExportStrings.DateValuePrefix() + dateValue.Date.ToString(CultureInfo.InvariantCulture) + ExportStrings.DateValueSuffix();
                                    }
                                    else if (subRule.Type == ExportStrings.NumberType() || subRule.Type == ExportStrings.NumberType2())
                                    {
                                        // Number values go into the condition as they were typed,
                                        // without passing through ValueFormatter.
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.OperatorPrefix() + subRule.Operator +
                                              ExportStrings.Separator() + subRule.Value;
                                    }
                                    else if (subRule.DisplayName.ToLower() == ExportStrings.FileNameField() && subRule.Type == ExportStrings.TextType())
                                    {
                                        if (subRule.Value.LastIndexOf('.') <= 0)
                                        {
                                            // The extension is written back into subRule.Value, so
                                            // the sub-rule keeps it after this call.
                                            subRule.Value = subRule.Value + ExportStrings.DefaultExtension();
                                        }
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.OperatorPrefix() + subRule.Operator +
                                              ExportStrings.Separator() +
                                              FieldNameResolver.ValueFormatter.Format(subRule.Value);
                                    }
                                    else
                                    {
                                        // Every other case uses the operator followed by the
                                        // formatted value.
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.OperatorPrefix() + subRule.Operator +
                                              ExportStrings.Separator() +
                                              FieldNameResolver.ValueFormatter.Format(subRule.Value);
                                    }
                                    // If the rule's text already contains this exact condition,
                                    // nothing is appended. Building again over the same rule
                                    // objects then adds no copy, although the leading-bracket trim
                                    // has already been applied.
                                    if (rule.InternalRule.Contains(condition))
                                    {
                                        break;
                                    }
                                    // When the whole original rule equals groupEnd, the condition
                                    // is placed before groupEnd, which is appended again after it.
                                    if (string.Equals(originalRule, groupEnd))
                                    {
                                        rule.InternalRule = rule.InternalRule + condition + groupEnd;
                                        break;
                                    }
                                    // In every other case the condition simply follows the trimmed
                                    // rule text.
                                    rule.InternalRule += condition;
                                    break;
                                }
                                else
                                {
                                    // On a type mismatch, UseDefaults is cleared and a message is
                                    // appended to ConditionText, which accumulates across rules,
                                    // then logged. fieldFound stays true, so the missing-field
                                    // branch below does not run for this rule.
                                    UseDefaults = false;
                                    ConditionText = ConditionText + ExportStrings.MismatchPrefix() + rule.SubRules.DisplayName + ExportStrings.MismatchSuffix();
                                    Logging.ExportLogger.GetLogger().WriteToLog(
                                        ExportStrings.FilterLogSource(), ExportStrings.BuildFilterLogTitle(), ExportStrings.MismatchPrefix() + rule.SubRules.DisplayName + ExportStrings.MismatchSuffix());
                                    break;
                                }
                            }
                        }
                        // On servers whose version family is SPFoundation2010, a field that was
                        // not found counts as found. No message is written, UseDefaults is not
                        // changed, and the rule is appended unchanged.
                        if (!fieldFound && ExportConfig.GetSession().GetServer().GetVersionFamily() == SPVersionFamily.SPFoundation2010)
                        {
                            fieldFound = true;
                        }
                        // For a missing field, ConditionText is overwritten rather than extended,
                        // so mismatch messages added earlier are lost. The names build up: a first
                        // missing field A gives "A", and a second field B gives A, ListSeparator,
                        // B, written with the plural prefix and suffix.
                        if (!fieldFound)
                        {
                            UseDefaults = false;
                            missingCount++;
                            if (missingCount == 1)
                            {
                                missingFields = rule.SubRules.DisplayName;
                                ConditionText = ExportStrings.MissingFieldPrefix() + missingFields + ExportStrings.MissingFieldSuffix();
                                // ConditionHint is the same in both branches: HintPrefix, the list
                                // name, then ClosingText.
                                ConditionHint = ExportStrings.HintPrefix() + ExportConfig.GetListName() + ExportStrings.ClosingText();
                            }
                            else
                            {
                                missingFields = missingFields + ExportStrings.ListSeparator() + rule.SubRules.DisplayName;
                                ConditionText = ExportStrings.MissingFieldsPrefix() + missingFields + ExportStrings.MissingFieldsSuffix();
                                ConditionHint = ExportStrings.HintPrefix() + ExportConfig.GetListName() + ExportStrings.ClosingText();
                            }
                            Logging.ExportLogger.GetLogger().WriteToLog(
                                ExportStrings.FilterLogSource(), ExportStrings.BuildFilterLogTitle(), ConditionText);
                        }
                    }
                    // Every rule is appended, including those without sub-rules and those that
                    // failed resolution, each followed by the separator.
                    builder.Append(rule.InternalRule + ExportStrings.Separator());
                    // FolderFilter is updated after each rule. If an exception stops the loop, it
                    // keeps the rules joined up to that point.
                    FolderFilter = builder.ToString().Trim();
                }
            }
            catch (System.Exception ex)
            {
                // Only the exception message is logged. The rule objects keep whatever changes
                // were made before the failure.
                Logging.ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.FilterLogSource(), ExportStrings.BuildFilterLogTitle(), ex.Message);
            }
        }

        /// <summary>
        /// Builds ItemFilter with the same flow as BuildFilterQuery, and leaves FolderFilter alone.
        /// It differs in a few ways. It first rewrites legacy boolean values when the list template
        /// id equals 102. Its exclude condition adds a null-check clause. It strips a lookup value
        /// down to the text after the delimiter, and it normalizes boolean values through
        /// NormalizeFlagValue. The ExtraName type is handled as a multi value for contains and as a
        /// number otherwise.
        /// </summary>
        private void BuildFilterQueryForVersion(System.Collections.Generic.List<Pelvera.SPListX.Exporting.Model.ExportRules> rules)
        {
            ItemFilter = "";
            int missingCount = 0;
            string missingFields = string.Empty;
            Pelvera.SPListX.Exporting.Model.MetadataSubRules subRule;
            bool fieldFound = false;
            string condition = string.Empty;
            System.Text.StringBuilder builder = new System.Text.StringBuilder();
            char[] brackets = new char[] { '(', ')' };
            string relationSuffix = ExportStrings.RelationSuffix();
            string groupEnd = ExportStrings.GroupEnd();
            string nameFieldDisplayName = string.Empty;
            try
            {
                // The same one-shot flag as in BuildFilterQuery: defaults are added here only if
                // the other builder has not already consumed the flag.
                if (ExportSettings.appendCustomCamlQuery)
                {
                    AddDefaultRules();
                    ExportSettings.appendCustomCamlQuery = false;
                }
                System.Collections.Generic.List<Pelvera.SPListX.Exporting.Model.ExportRules> expandedRules = ExpandMetadataRules(rules);
                // As in the folder builder, only a mismatch or a missing field clears this flag.
                // An empty list leaves ItemFilter empty.
                UseDefaults = true;
                foreach (Pelvera.SPListX.Exporting.Model.ExportRules rule in expandedRules)
                {
                    if (rule.SubRules != null)
                    {
                        // Name aliases resolve to the display name of the NameFieldKey mapping,
                        // exactly as in BuildFilterQuery, including keeping an earlier value when
                        // that mapping is absent.
                        if (string.Equals(rule.SubRules.DisplayName, ExportStrings.NameAlias1(),
                            StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(rule.SubRules.DisplayName, ExportStrings.NameAlias2(),
                                StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(rule.SubRules.DisplayName, ExportStrings.NameAlias1(),
                                StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(rule.SubRules.InternalName, ExportStrings.NameFieldKey(),
                                StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (ExportConfig.GetFieldMappings().FindByInternalName(ExportStrings.NameFieldKey()) != null)
                            {
                                nameFieldDisplayName = ExportConfig.GetFieldMappings().FindByInternalName(ExportStrings.NameFieldKey()).GetDisplayName();
                            }
                            rule.SubRules.DisplayName = nameFieldDisplayName;
                        }
                        // Applies only when the list template id equals 102, and runs before the
                        // field lookup, so the lookup uses the renamed field.
                        if (ExportConfig.GetListTemplateId() == 102)
                        {
                            // The display name is compared with SourceFieldName ordinally and
                            // case-sensitively, while the value is compared with the legacy true
                            // or false text ignoring case. A match renames the field to
                            // TargetFieldName and sets the value to TrueValue or FalseValue.
                            if (string.Equals(rule.SubRules.DisplayName, ExportStrings.SourceFieldName())
                                && string.Equals(rule.SubRules.Value, ExportStrings.LegacyTrueValue(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                rule.SubRules.DisplayName = ExportStrings.TargetFieldName();
                                rule.SubRules.Value = ExportStrings.TrueValue();
                            }
                            else if (string.Equals(rule.SubRules.DisplayName, ExportStrings.SourceFieldName())
                                 && string.Equals(rule.SubRules.Value, ExportStrings.LegacyFalseValue(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                rule.SubRules.DisplayName = ExportStrings.TargetFieldName();
                                rule.SubRules.Value = ExportStrings.FalseValue();
                            }
                        }
                        fieldFound = false;
                        foreach (FieldMapping mapping in
                            ExportConfig.GetFieldMappings())
                        {
                            // As in BuildFilterQuery, the first mapping with the same display name
                            // decides, and both of its branches break out of the loop.
                            if (string.Equals(mapping.GetDisplayName(), rule.SubRules.DisplayName,
                                StringComparison.InvariantCultureIgnoreCase))
                            {
                                fieldFound = true;
                                if (MatchesFieldType(mapping.GetFieldType(), rule.SubRules.Type))
                                {
                                    subRule = rule.SubRules;
                                    subRule.DisplayName = mapping.GetDisplayName();
                                    subRule.InternalName = mapping.GetInternalName();
                                    string relation = subRule.Relation;
                                    string originalRule = rule.InternalRule;
                                    // originalRule keeps the untrimmed text. InternalRule loses
                                    // its leading '(' and ')' characters before the condition is
                                    // appended.
                                    rule.InternalRule = rule.InternalRule.TrimStart(brackets);
                                    if (string.Equals(originalRule, relationSuffix))
                                    {
                                        relation += relationSuffix;
                                    }
                                    if (subRule.Operator == ExportStrings.NoValueOperator1() || subRule.Operator == ExportStrings.NoValueOperator2())
                                    {
                                        condition = relation + ExportStrings.FieldStart() + rule.SubRules.InternalName + ExportStrings.OperatorPrefix() +
                                               rule.SubRules.Operator;
                                    }
                                    else if (subRule.Operator == ExportStrings.StartsWithOperator())
                                    {
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.MatchOperator() +
                                               FieldNameResolver.ValueFormatter.Format(
                                                   subRule.Value + ExportStrings.Wildcard());
                                    }
                                    else if (subRule.Operator == ExportStrings.EndsWithOperator())
                                    {
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.MatchOperator() +
                                               FieldNameResolver.ValueFormatter.Format(
                                                   ExportStrings.Wildcard() + subRule.Value);
                                    }
                                    else if (subRule.Operator == ExportStrings.ContainsOperator())
                                    {
                                        // This type list has ExtraName where the folder builder
                                        // has MultiType7. For these types, ';'-separated values
                                        // each become their own contains-condition, and empty
                                        // pieces are skipped.
                                        if (subRule.Type == ExportStrings.MultiType1() || subRule.Type == ExportStrings.MultiType2() ||
                                            subRule.Type == ExportStrings.MultiType3() || subRule.Type == ExportStrings.MultiType4() ||
                                            subRule.Type == ExportStrings.MultiType5() || subRule.Type == ExportStrings.LookupType() ||
                                            subRule.Type == ExportStrings.MultiType6() || subRule.Type == ExportStrings.ExtraName())
                                        {
                                            condition = string.Empty;
                                            string[] values = subRule.Value.Split(new char[] { ';' });
                                            if (values.Length > 0)
                                            {
                                                foreach (string value in values)
                                                {
                                                    if (!string.IsNullOrEmpty(value))
                                                    {
                                                        condition = condition + relation + ExportStrings.FieldStart() + subRule.InternalName +
                                                              ExportStrings.MatchOperator() +
                                                              FieldNameResolver.ValueFormatter.Format(
                                                                  ExportStrings.Wildcard() + value + ExportStrings.Wildcard()) + ExportStrings.AndJoin();
                                                    }
                                                }
                                            }
                                            condition = condition.TrimEnd(new char[] { 'a', 'n', 'd', ' ' });
                                        }
                                        else
                                        {
                                            condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.MatchOperator() +
                                                FieldNameResolver.ValueFormatter.Format(
                                                    ExportStrings.Wildcard() + subRule.Value + ExportStrings.Wildcard());
                                        }
                                    }
                                    else if (subRule.Operator == ExportStrings.ExcludeOperator())
                                    {
                                        // After the negated match, a second clause is added:
                                        // NullCheckJoin, the internal name, NullCheckOperator and
                                        // the formatted raw value, then GroupEnd to close the
                                        // group.
                                        condition = relation + ExportStrings.NegatedFieldStart() + subRule.InternalName + ExportStrings.MatchOperator() +
                                           FieldNameResolver.ValueFormatter.Format(
                                                 ExportStrings.ExcludePrefix() + subRule.Value + ExportStrings.ExcludeSuffix()) + ExportStrings.NullCheckJoin() +
                                              subRule.InternalName + ExportStrings.NullCheckOperator() +
                                              FieldNameResolver.ValueFormatter.Format(subRule.Value) +
                                              ExportStrings.GroupEnd();
                                    }
                                    else if (subRule.Type == ExportStrings.DateTimeType())
                                    {
                                        System.DateTime dateValue = System.DateTime.MinValue;
                                        System.DateTime.TryParse(subRule.Value, CultureInfo.InvariantCulture,
                                            DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal,
                                            out dateValue);
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.OperatorPrefix() + subRule.Operator +
                                               ExportStrings.DateValuePrefix() + dateValue.Date.ToString(CultureInfo.InvariantCulture) + ExportStrings.DateValueSuffix();
                                    }
                                    else if (subRule.Type == ExportStrings.NumberType() || subRule.Type == ExportStrings.NumberType2() || subRule.Type == ExportStrings.ExtraName())
                                    {
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.OperatorPrefix() + subRule.Operator +
                                               ExportStrings.Separator() + subRule.Value;
                                    }
                                    else if (subRule.Type == ExportStrings.LookupType())
                                    {
                                        // Only the text after the first lookup delimiter is kept
                                        // and written back into the sub-rule. For a value X,
                                        // delimiter, Y, the filter uses Y; with a second
                                        // delimiter, everything after the first one is kept,
                                        // including the second delimiter.
                                        if (subRule.Value.Contains(ExportStrings.LookupDelimiter()))
                                        {
                                            subRule.Value = subRule.Value.Substring(subRule.Value.IndexOf(ExportStrings.LookupDelimiter()) + 1);
                                        }
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.OperatorPrefix() + subRule.Operator +
                                               ExportStrings.Separator() +
                                              FieldNameResolver.ValueFormatter.Format(subRule.Value);
                                    }
                                    else if (subRule.Type == ExportStrings.BooleanType())
                                    {
                                        // Boolean values are normalized to the on or off flag, and
                                        // unrecognized text becomes empty.
                                        string flagValue = NormalizeFlagValue(subRule.Value);
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.OperatorPrefix() +
                                               subRule.Operator + ExportStrings.Separator() +
                                              FieldNameResolver.ValueFormatter.Format(flagValue);
                                    }
                                    else if (subRule.DisplayName.ToLower() == ExportStrings.FileNameField() && subRule.Type == ExportStrings.TextType())
                                    {
                                        if (subRule.Value.LastIndexOf('.') <= 0)
                                        {
                                            subRule.Value = subRule.Value + ExportStrings.DefaultExtension();
                                        }
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.OperatorPrefix() + subRule.Operator +
                                               ExportStrings.Separator() +
                                              FieldNameResolver.ValueFormatter.Format(
                                                  subRule.Value);
                                    }
                                    else
                                    {
                                        condition = relation + ExportStrings.FieldStart() + subRule.InternalName + ExportStrings.OperatorPrefix() + subRule.Operator +
                                               ExportStrings.Separator() +
                                              FieldNameResolver.ValueFormatter.Format(
                                                  subRule.Value);
                                    }
                                    // An identical condition already in the rule text is not
                                    // appended again.
                                    if (rule.InternalRule.Contains(condition))
                                    {
                                        break;
                                    }
                                    // When the original rule equals groupEnd, the condition is
                                    // inserted and groupEnd is appended after it.
                                    if (string.Equals(originalRule, groupEnd))
                                    {
                                        rule.InternalRule = rule.InternalRule + condition + groupEnd;
                                        break;
                                    }
                                    rule.InternalRule += condition;
                                    break;
                                }
                                else
                                {
                                    // On a type mismatch, UseDefaults is cleared and ConditionText
                                    // is extended, with the log title of the version builder. The
                                    // rule text stays as it was.
                                    UseDefaults = false;
                                    ConditionText = ConditionText + ExportStrings.MismatchPrefix() + rule.SubRules.DisplayName + ExportStrings.MismatchSuffix();
                                    Logging.ExportLogger.GetLogger().WriteToLog(
                                        ExportStrings.FilterLogSource(), ExportStrings.BuildVersionFilterLogTitle(), ExportStrings.MismatchPrefix() + rule.SubRules.DisplayName + ExportStrings.MismatchSuffix());
                                    break;
                                }
                            }
                        }
                        // On SPFoundation2010 servers, a field that was not found is treated as
                        // found, so the rule passes through silently.
                        if (!fieldFound && ExportConfig.GetSession().GetServer().GetVersionFamily() == SPVersionFamily.SPFoundation2010)
                        {
                            fieldFound = true;
                        }
                        // ConditionText is rebuilt from the gathered missing-field names,
                        // replacing any mismatch text added before. ConditionHint names the list.
                        if (!fieldFound)
                        {
                            UseDefaults = false;
                            missingCount++;
                            if (missingCount == 1)
                            {
                                missingFields = rule.SubRules.DisplayName;
                                ConditionText = ExportStrings.MissingFieldsPrefix() + missingFields + ExportStrings.MissingFieldSuffix();
                                ConditionHint = ExportStrings.HintPrefix() + ExportConfig.GetListName() + ExportStrings.ClosingText();
                            }
                            else
                            {
                                missingFields = missingFields + ExportStrings.ListSeparator() + rule.SubRules.DisplayName;
                                ConditionText = ExportStrings.MissingFieldsPrefix() + missingFields + ExportStrings.MissingFieldSuffix();
                                ConditionHint = ExportStrings.HintPrefix() + ExportConfig.GetListName() + ExportStrings.ClosingText();
                            }
                            Logging.ExportLogger.GetLogger().WriteToLog(
                                ExportStrings.FilterLogSource(), ExportStrings.BuildVersionFilterLogTitle(), ConditionText);
                        }
                    }
                    // The InternalRule of every rule is appended with a separator, including rules
                    // without sub-rules.
                    builder.Append(rule.InternalRule + ExportStrings.Separator());
                    // ItemFilter is refreshed after each rule, so after an exception it holds the
                    // rules joined so far.
                    ItemFilter = builder.ToString().Trim();
                }
            }
            catch (System.Exception ex)
            {
                // Failures are logged with the version builder's title and swallowed.
                Logging.ExportLogger.GetLogger().WriteToLog(
                    ExportStrings.FilterLogSource(), ExportStrings.BuildVersionFilterLogTitle(), ex.Message);
            }
        }

        /// <summary>
        /// Maps a boolean value to FlagOn or FlagOff, and returns an empty string for any other
        /// input. The input is lower-cased with the current culture and compared with == against
        /// each constant. YesText, FlagOn and TrueValue give FlagOn; NoText, FlagOff and FalseText
        /// give FlagOff. A null value makes ToLower throw, and the caller's catch logs it.
        /// </summary>
        private string NormalizeFlagValue(string value)
        {
            string result = string.Empty;
            string lower = value.ToLower();
            if (lower == ExportStrings.YesText() || lower == ExportStrings.FlagOn() || lower == ExportStrings.TrueValue())
            {
                result = ExportStrings.FlagOn();
            }
            else if (lower == ExportStrings.NoText() || lower == ExportStrings.FlagOff() || lower == ExportStrings.FalseText())
            {
                result = ExportStrings.FlagOff();
            }
            // An empty result means the value matched none of the six constants. The caller still
            // formats it and puts it into the condition.
            return result;
        }
        #endregion

    }
}
