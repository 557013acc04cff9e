/*
 * Turns a list of migration rules into filter-query strings for a source list's folders and items,
 * then fills date and increment placeholders in those strings for one target file, list item or
 * folder. The two builders match each sub-rule to a field of sourceList, check the field's type,
 * build one condition per sub-rule from ExportStrings pieces, and join every rule's InternalRule
 * into folderRuleQuery or itemRuleQuery. While doing so they set isRuleValid and ruleMessage. The
 * UpdateOutput methods must run after a build, because they copy those query fields into ItemToken
 * or FolderToken before replacing placeholders with times taken from the target or from
 * TaskLoggingTable. Those methods also reset newRow and the rows of itemAttributeMetaDynamic,
 * which UpdateItemMetaDynamics fills again.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Text;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting
{
    public partial class Translator : TranslatorBase, ITranslator
    {
        /// <summary>
        /// Builds folderRuleQuery. Each prepared rule's sub-rule is matched by display name against
        /// sourceList.Fields and checked for a compatible type. It is then turned into one
        /// condition string, which is added to that rule's InternalRule. The InternalRule values of
        /// all rules are joined with ValueSeparator. Missing and mismatched fields clear
        /// isRuleValid, add to ruleMessage and are logged. Any exception is logged by message only,
        /// and the query fields keep whatever had been built up to that point.
        /// </summary>
        private void BuildFolderRuleQuery(List<MigrationRules> rules)
        {
            // Both query fields are cleared, so a folder build also discards an earlier item
            // query. With no prepared rules, both stay empty.
            itemRuleQuery = "";
            folderRuleQuery = "";
            // These two locals gather missing field names across all rules of this call, so the
            // final message lists every missing field.
            int missingFieldCount = 0;
            string missingFields = string.Empty;
            MetadataSubRules subRule;
            bool isFieldFound = false;
            StringBuilder ruleQuery = new StringBuilder();
            string condition = string.Empty;
            string nameFieldDisplayName = string.Empty;
            try
            {
                // isRuleValid starts true and is only ever set false below, so one missing or
                // mismatched field marks the whole rule set invalid.
                isRuleValid = true;
                // The flag is cleared right after the append, so the custom query is added once
                // per rule object, whichever builder runs first.
                if (rule.appendCustomCamlQuery)
                {
                    AppendCustomCamlQuery();
                    rule.appendCustomCamlQuery = false;
                }
                List<MigrationRules> preparedRules = PrepareRules(rules);
                foreach (MigrationRules migrationRule in preparedRules)
                {
                    // A rule without a sub-rule skips field matching, but its InternalRule is
                    // still joined into the query at the end of the loop.
                    if (migrationRule.SubRules != null)
                    {
                        // Any of the four display-name aliases, the internal-name alias or an
                        // empty display name redirects the sub-rule to the list's name field. If
                        // no field exists under NameFieldKey, the display name becomes the value
                        // left by an earlier rule in this call, or an empty string.
                        if (string.Equals(migrationRule.SubRules.DisplayName, ExportStrings.NameFieldAlias1(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(migrationRule.SubRules.DisplayName, ExportStrings.NameFieldAlias2(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(migrationRule.SubRules.DisplayName, ExportStrings.NameFieldAlias4(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(migrationRule.SubRules.DisplayName, ExportStrings.NameFieldAlias3(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(migrationRule.SubRules.InternalName, ExportStrings.NameFieldInternalAlias(), StringComparison.InvariantCultureIgnoreCase)
                            || string.IsNullOrEmpty(migrationRule.SubRules.DisplayName))
                        {
                            if (sourceList.Fields[ExportStrings.NameFieldKey()] != null)
                            {
                                nameFieldDisplayName = sourceList.Fields[ExportStrings.NameFieldKey()].DisplayName;
                            }
                            migrationRule.SubRules.DisplayName = nameFieldDisplayName;
                        }

                        // The scan stops at the first case-insensitive display-name match, whether
                        // or not the types are compatible.
                        foreach (SPField field in sourceList.Fields)
                        {
                            if (string.Equals(field.DisplayName, migrationRule.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                isFieldFound = true;
                                if (IsFieldTypeCompatible(field.Type, migrationRule.SubRules.Type))
                                {
                                    subRule = migrationRule.SubRules;
                                    // The sub-rule is changed in place: suffixes are added to both
                                    // names, and the suffixed InternalName is the one written into
                                    // every condition below.
                                    subRule.DisplayName = field.DisplayName + ExportStrings.DisplayNameSuffix();
                                    subRule.InternalName = field.InternalName + ExportStrings.InternalNameSuffix();
                                    // relation is the text that joins this condition to the one
                                    // before it, and each branch starts its condition with it.
                                    string relation = subRule.Relation;
                                    condition = string.Empty;

                                    // The two valueless operators give a field-and-operator
                                    // condition with no value part.
                                    if (subRule.Operator == ExportStrings.ValuelessOperator1() || subRule.Operator == ExportStrings.ValuelessOperator2())
                                    {
                                        condition = subRule.Relation + ExportStrings.FieldOpen() + migrationRule.SubRules.InternalName + ExportStrings.FieldOperatorSeparator() + migrationRule.SubRules.Operator;
                                    }
                                    else if (subRule.Operator == ExportStrings.StartsWithOperator())
                                    {
                                        // StartsWith puts the wildcard after the value and
                                        // EndsWith puts it before the value. The wildcard is
                                        // escaped together with the value.
                                        condition = subRule.Relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.LikeSeparator() + StringHelper.Escape(subRule.Value + ExportStrings.Wildcard());
                                    }
                                    else if (subRule.Operator == ExportStrings.EndsWithOperator())
                                    {
                                        condition = subRule.Relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.LikeSeparator() + StringHelper.Escape(ExportStrings.Wildcard() + subRule.Value);
                                    }
                                    else if (subRule.Operator == ExportStrings.ContainsOperator())
                                    {
                                        // For multi-value types, a Contains value is split on ';'
                                        // and each non-empty piece becomes its own
                                        // wildcard-wrapped like-condition, each starting with
                                        // relation and ending with AndSeparator. For example,
                                        // "x;;y" gives two conditions, because the empty middle
                                        // piece is skipped.
                                        if (IsMultiValueType(subRule.Type))
                                        {
                                            string[] values = subRule.Value.Split(new char[] { ';' });
                                            if (values.Length > 0)
                                            {
                                                foreach (string value in values)
                                                {
                                                    if (!string.IsNullOrEmpty(value))
                                                    {
                                                        condition = condition + relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.LikeSeparator() + StringHelper.Escape(ExportStrings.Wildcard() + value + ExportStrings.Wildcard()) + ExportStrings.AndSeparator();
                                                    }
                                                }
                                            }
                                            // TrimEnd removes any trailing run of the characters
                                            // 'a', 'n', 'd' and space from the joined text. If
                                            // every piece was empty, condition stays empty and the
                                            // check below appends nothing.
                                            condition = condition.TrimEnd(new char[] { 'a', 'n', 'd', ' ' });
                                        }
                                        else
                                        {
                                            condition = relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.LikeSeparator() + StringHelper.Escape(ExportStrings.Wildcard() + subRule.Value + ExportStrings.Wildcard());
                                        }
                                    }
                                    else if (subRule.Operator == ExportStrings.CompositeOperator())
                                    {
                                        // In the folder query, the composite operator gives three
                                        // alternatives inside one group: a like-match on the value
                                        // wrapped in ValueListPrefix and ValueListSuffix, an exact
                                        // match, and a contains-match. GroupSeparator separates
                                        // them and CloseGroup ends the group.
                                        condition = subRule.Relation + ExportStrings.GroupedFieldOpen() + subRule.InternalName + ExportStrings.LikeSeparator() + StringHelper.Escape(ExportStrings.ValueListPrefix() + subRule.Value + ExportStrings.ValueListSuffix())
                                            + ExportStrings.GroupSeparator() + subRule.InternalName + ExportStrings.EqualsSeparator() + StringHelper.Escape(subRule.Value)
                                            + ExportStrings.GroupSeparator() + subRule.InternalName + ExportStrings.LikeSeparator() + StringHelper.Escape(ExportStrings.Wildcard() + subRule.Value + ExportStrings.Wildcard())
                                            + ExportStrings.CloseGroup();
                                    }
                                    else if (subRule.Type == ExportStrings.DateTimeType())
                                    {
                                        // The value is parsed with the invariant culture and read
                                        // as UTC. Only the date part is kept, with the time set to
                                        // midnight, and it is written in the invariant culture's
                                        // default format. If parsing fails, condition stays empty,
                                        // and since every string contains the empty string, the
                                        // Contains check below appends nothing.
                                        DateTime date = DateTime.MinValue;
                                        if (DateTime.TryParse(subRule.Value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out date))
                                        {
                                            condition = subRule.Relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.FieldOperatorSeparator() + subRule.Operator + ExportStrings.DateValuePrefix() + date.Date.ToString(CultureInfo.InvariantCulture) + ExportStrings.ClosingSuffix();
                                        }
                                    }
                                    else if (subRule.Type == ExportStrings.NumberType() || subRule.Type == ExportStrings.CurrencyType())
                                    {
                                        // Number and currency values go into the condition exactly
                                        // as given, without escaping.
                                        condition = subRule.Relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.FieldOperatorSeparator() + subRule.Operator + ExportStrings.ValueSeparator() + subRule.Value;
                                    }
                                    else if (subRule.Type == ExportStrings.BooleanType())
                                    {
                                        // An unrecognised boolean spelling becomes an empty value
                                        // here. The folder query does not escape it.
                                        string booleanValue = NormalizeBooleanValue(subRule.Value);
                                        condition = subRule.Relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.FieldOperatorSeparator() + subRule.Operator + ExportStrings.ValueSeparator() + booleanValue;
                                    }
                                    else
                                    {
                                        // Every other type gets a plain field, operator and
                                        // escaped-value condition.
                                        condition = subRule.Relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.FieldOperatorSeparator() + subRule.Operator + ExportStrings.ValueSeparator() + StringHelper.Escape(subRule.Value);
                                    }

                                    // The condition is added only if InternalRule does not already
                                    // hold it, so building again with the same rule objects does
                                    // not repeat it.
                                    if (!migrationRule.InternalRule.Contains(condition))
                                    {
                                        migrationRule.InternalRule += condition;
                                    }
                                    break;
                                }
                                // This is reached when a name matches but the types do not.
                                // isFieldFound stays true, so the missing-field branch is skipped,
                                // but the rule is marked invalid and the mismatch text is appended
                                // to ruleMessage and logged.
                                isRuleValid = false;
                                ruleMessage = ruleMessage + ExportStrings.FieldMismatchPrefix() + migrationRule.SubRules.DisplayName + ExportStrings.FieldMismatchSuffix();
                                ExportLogger.GetInstance().WriteToLog(ExportStrings.LogSource(), ExportStrings.RuleFieldWarningTitle(), ExportStrings.FieldMismatchPrefix() + migrationRule.SubRules.DisplayName + ExportStrings.FieldMismatchSuffix());
                                break;
                            }
                            // The flag is reset after every field that does not match, so a full
                            // scan with no match ends with it false.
                            isFieldFound = false;
                        }

                        // When the parent web's version family is Unknown, a field that was not
                        // found is not reported as missing.
                        if (!isFieldFound && sourceList.ParentWeb.Version.Family == SPVersionFamily.Unknown)
                        {
                            isFieldFound = true;
                        }
                        if (!isFieldFound)
                        {
                            isRuleValid = false;
                            missingFieldCount++;
                            // missingFields grows with each missing field. With "A" and then "B"
                            // missing, it is "A" and then "A" + FieldNameSeparator + "B".
                            // ruleMessage is rebuilt from the whole list each time rather than
                            // appended to.
                            if (missingFieldCount == 1)
                            {
                                missingFields = migrationRule.SubRules.DisplayName;
                            }
                            else
                            {
                                missingFields = missingFields + ExportStrings.FieldNameSeparator() + migrationRule.SubRules.DisplayName;
                            }
                            ruleMessage = ExportStrings.MissingFieldsPrefix() + missingFields + ExportStrings.MissingFieldsSuffix();
                            ExportLogger.GetInstance().WriteToLog(ExportStrings.LogSource(), ExportStrings.RuleFieldWarningTitle(), ruleMessage);
                        }
                    }
                    // Each rule adds its InternalRule and a ValueSeparator. folderRuleQuery is
                    // reassigned and trimmed on every pass, so after the last rule it holds the
                    // full joined text without surrounding whitespace.
                    ruleQuery.Append(migrationRule.InternalRule + ExportStrings.ValueSeparator());
                    folderRuleQuery = ruleQuery.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged. The method returns normally, and callers
                // see no error apart from the partial query.
                ExportLogger.GetInstance().WriteToLog(ExportStrings.LogSource(), ExportStrings.FolderRuleErrorTitle(), ex.Message);
            }
        }

        /// <summary>
        /// Builds itemRuleQuery the same way as the folder builder, with three differences. It
        /// handles group markers stored in InternalRule, it has branches for user and file-name
        /// fields, and its composite condition has two alternatives instead of three.
        /// folderRuleQuery is left as it is.
        /// </summary>
        private void BuildItemRuleQuery(List<MigrationRules> rules)
        {
            // Only itemRuleQuery is cleared, so a folder query built earlier survives.
            itemRuleQuery = "";
            int missingFieldCount = 0;
            string missingFields = string.Empty;
            string condition = string.Empty;
            MetadataSubRules subRule;
            bool isFieldFound = false;
            StringBuilder ruleQuery = new StringBuilder();
            // groupChars is used to strip leading '(' and ')' characters from InternalRule before
            // a condition is added.
            char[] groupChars = new char[] { '(', ')' };
            string openGroup = ExportStrings.OpenGroup();
            string closeGroup = ExportStrings.CloseGroup();
            string nameFieldDisplayName = string.Empty;
            try
            {
                // As in the folder builder, validity starts true and any bad sub-rule clears it
                // for the whole set.
                isRuleValid = true;
                if (rule.appendCustomCamlQuery)
                {
                    AppendCustomCamlQuery();
                    rule.appendCustomCamlQuery = false;
                }
                List<MigrationRules> preparedRules = PrepareRules(rules);
                foreach (MigrationRules migrationRule in preparedRules)
                {
                    if (migrationRule.SubRules != null)
                    {
                        // The same alias redirection as in the folder builder: these names, or an
                        // empty display name, resolve to the list's name field.
                        if (string.Equals(migrationRule.SubRules.DisplayName, ExportStrings.NameFieldAlias1(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(migrationRule.SubRules.DisplayName, ExportStrings.NameFieldAlias2(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(migrationRule.SubRules.DisplayName, ExportStrings.NameFieldAlias3(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(migrationRule.SubRules.DisplayName, ExportStrings.NameFieldAlias4(), StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(migrationRule.SubRules.InternalName, ExportStrings.NameFieldInternalAlias(), StringComparison.InvariantCultureIgnoreCase)
                            || string.IsNullOrEmpty(migrationRule.SubRules.DisplayName))
                        {
                            if (sourceList.Fields[ExportStrings.NameFieldKey()] != null)
                            {
                                nameFieldDisplayName = sourceList.Fields[ExportStrings.NameFieldKey()].DisplayName;
                            }
                            migrationRule.SubRules.DisplayName = nameFieldDisplayName;
                        }

                        // The first case-insensitive display-name match ends the scan, whether the
                        // types fit or not.
                        foreach (SPField field in sourceList.Fields)
                        {
                            if (string.Equals(field.DisplayName, migrationRule.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                isFieldFound = true;
                                if (IsFieldTypeCompatible(field.Type, migrationRule.SubRules.Type))
                                {
                                    subRule = migrationRule.SubRules;
                                    subRule.DisplayName = field.DisplayName + ExportStrings.DisplayNameSuffix();
                                    subRule.InternalName = field.InternalName + ExportStrings.InternalNameSuffix();
                                    string relation = subRule.Relation;
                                    // originalRule keeps InternalRule from before trimming, so the
                                    // group decisions below test the rule's own marker. When it
                                    // was exactly the open-group marker, that marker moves into
                                    // relation, so the condition starts with relation followed by
                                    // the marker.
                                    string originalRule = migrationRule.InternalRule;
                                    migrationRule.InternalRule = migrationRule.InternalRule.TrimStart(groupChars);
                                    if (string.Equals(originalRule, openGroup))
                                    {
                                        relation += openGroup;
                                    }
                                    // condition is reset for each matched sub-rule, so a branch
                                    // that builds nothing leaves it empty rather than holding the
                                    // previous rule's text.
                                    condition = string.Empty;

                                    if (subRule.Operator == ExportStrings.ValuelessOperator1() || subRule.Operator == ExportStrings.ValuelessOperator2())
                                    {
                                        condition = relation + ExportStrings.FieldOpen() + migrationRule.SubRules.InternalName + ExportStrings.FieldOperatorSeparator() + migrationRule.SubRules.Operator;
                                    }
                                    else if (subRule.Operator == ExportStrings.StartsWithOperator())
                                    {
                                        condition = relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.LikeSeparator() + StringHelper.Escape(subRule.Value + ExportStrings.Wildcard());
                                    }
                                    else if (subRule.Operator == ExportStrings.EndsWithOperator())
                                    {
                                        condition = relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.LikeSeparator() + StringHelper.Escape(ExportStrings.Wildcard() + subRule.Value);
                                    }
                                    else if (subRule.Operator == ExportStrings.ContainsOperator())
                                    {
                                        // The multi-value split works as in the folder builder.
                                        // Each non-empty piece after ';' gets its own
                                        // like-condition, starting with relation, which already
                                        // includes any open-group marker.
                                        if (IsMultiValueType(subRule.Type))
                                        {
                                            string[] values = subRule.Value.Split(new char[] { ';' });
                                            if (values.Length > 0)
                                            {
                                                foreach (string value in values)
                                                {
                                                    if (!string.IsNullOrEmpty(value))
                                                    {
                                                        condition = condition + relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.LikeSeparator() + StringHelper.Escape(ExportStrings.Wildcard() + value + ExportStrings.Wildcard()) + ExportStrings.AndSeparator();
                                                    }
                                                }
                                            }
                                            // Any trailing run of 'a', 'n', 'd' and space
                                            // characters is removed from the joined pieces.
                                            condition = condition.TrimEnd(new char[] { 'a', 'n', 'd', ' ' });
                                        }
                                        else
                                        {
                                            condition = relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.LikeSeparator() + StringHelper.Escape(ExportStrings.Wildcard() + subRule.Value + ExportStrings.Wildcard());
                                        }
                                    }
                                    else if (subRule.Operator == ExportStrings.CompositeOperator())
                                    {
                                        // The item composite condition groups two alternatives: a
                                        // like-match on the value wrapped in the value-list prefix
                                        // and suffix, and an exact match.
                                        condition = relation + ExportStrings.GroupedFieldOpen() + subRule.InternalName + ExportStrings.LikeSeparator() + StringHelper.Escape(ExportStrings.ValueListPrefix() + subRule.Value + ExportStrings.ValueListSuffix())
                                            + ExportStrings.GroupSeparator() + subRule.InternalName + ExportStrings.EqualsSeparator() + StringHelper.Escape(subRule.Value)
                                            + ExportStrings.CloseGroup();
                                    }
                                    else if (subRule.Type == ExportStrings.DateTimeType())
                                    {
                                        DateTime date = DateTime.MinValue;
                                        // The date is parsed as UTC with the invariant culture,
                                        // and only its date part is written. A failed parse leaves
                                        // condition empty, and the check below then leaves
                                        // InternalRule unchanged.
                                        if (DateTime.TryParse(subRule.Value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out date))
                                        {
                                            condition = relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.FieldOperatorSeparator() + subRule.Operator + ExportStrings.DateValuePrefix() + date.Date.ToString(CultureInfo.InvariantCulture) + ExportStrings.ClosingSuffix();
                                        }
                                    }
                                    else if (subRule.Type == ExportStrings.NumberType() || subRule.Type == ExportStrings.CurrencyType())
                                    {
                                        // Number and currency values are inserted without
                                        // escaping.
                                        condition = relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.FieldOperatorSeparator() + subRule.Operator + ExportStrings.ValueSeparator() + subRule.Value;
                                    }
                                    else if (subRule.Type == ExportStrings.UserType())
                                    {
                                        // When the value holds UserValueSeparator, only the text
                                        // starting one character after its first occurrence is
                                        // kept and stored back into subRule.Value. That login name
                                        // is then looked up through userQueryService, and the
                                        // escaped display name goes into the condition.
                                        if (subRule.Value.Contains(ExportStrings.UserValueSeparator()))
                                        {
                                            subRule.Value = subRule.Value.Substring(subRule.Value.IndexOf(ExportStrings.UserValueSeparator()) + 1);
                                        }
                                        condition = relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.FieldOperatorSeparator() + subRule.Operator + ExportStrings.ValueSeparator() + StringHelper.Escape(userQueryService.QueryUserDisplayName(subRule.Value, UserNameQueryType.LoginName));
                                    }
                                    else if (subRule.Type == ExportStrings.BooleanType())
                                    {
                                        string booleanValue = NormalizeBooleanValue(subRule.Value);
                                        // In the item query, the normalized boolean is escaped,
                                        // unlike in the folder query.
                                        condition = relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.FieldOperatorSeparator() + subRule.Operator + ExportStrings.ValueSeparator() + StringHelper.Escape(booleanValue);
                                    }
                                    else if (subRule.DisplayName.ToLower() == ExportStrings.FileNameDisplayName() && subRule.Type == ExportStrings.FileType())
                                    {
                                        // If there is no dot (index -1) or the only dot is the
                                        // first character (index 0), DefaultExtension is appended.
                                        // For example, "report" gives -1 and ".cfg" gives 0, so
                                        // both get the extension, while "a.doc" gives 1 and stays
                                        // as it is. The result is stored back into subRule.Value.
                                        int extensionIndex = subRule.Value.LastIndexOf('.');
                                        if (extensionIndex <= 0)
                                        {
                                            subRule.Value = subRule.Value + ExportStrings.DefaultExtension();
                                        }
                                        condition = relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.FieldOperatorSeparator() + subRule.Operator + ExportStrings.ValueSeparator() + StringHelper.Escape(subRule.Value);
                                    }
                                    else
                                    {
                                        condition = relation + ExportStrings.FieldOpen() + subRule.InternalName + ExportStrings.FieldOperatorSeparator() + subRule.Operator + ExportStrings.ValueSeparator() + StringHelper.Escape(subRule.Value);
                                    }

                                    // A condition already present, including the empty condition
                                    // from a failed date parse, ends the scan without changing
                                    // InternalRule.
                                    if (migrationRule.InternalRule.Contains(condition))
                                    {
                                        break;
                                    }
                                    // When InternalRule was exactly the close-group marker, the
                                    // condition is followed by that marker, which closes the group
                                    // after this sub-rule.
                                    if (string.Equals(originalRule, closeGroup))
                                    {
                                        migrationRule.InternalRule = migrationRule.InternalRule + condition + closeGroup;
                                        break;
                                    }
                                    migrationRule.InternalRule += condition;
                                    break;
                                }
                                // The names match but the types do not: the rule is marked
                                // invalid, the mismatch is appended to ruleMessage and logged, and
                                // the missing-field report is skipped because isFieldFound is
                                // true.
                                isRuleValid = false;
                                ruleMessage = ruleMessage + ExportStrings.FieldMismatchPrefix() + migrationRule.SubRules.DisplayName + ExportStrings.FieldMismatchSuffix();
                                ExportLogger.GetInstance().WriteToLog(ExportStrings.LogSource(), ExportStrings.RuleFieldWarningTitle(), ExportStrings.FieldMismatchPrefix() + migrationRule.SubRules.DisplayName + ExportStrings.FieldMismatchSuffix());
                                break;
                            }
                            // This is reset after each field that does not match, so a scan
                            // without a match leaves the flag false.
                            isFieldFound = false;
                        }

                        // On an Unknown version family, a field that was not found is accepted
                        // silently.
                        if (!isFieldFound && sourceList.ParentWeb.Version.Family == SPVersionFamily.Unknown)
                        {
                            isFieldFound = true;
                        }
                        if (!isFieldFound)
                        {
                            isRuleValid = false;
                            missingFieldCount++;
                            // Missing names are joined with FieldNameSeparator, and ruleMessage is
                            // rebuilt from the full list each time, replacing any earlier text in
                            // it.
                            if (missingFieldCount == 1)
                            {
                                missingFields = migrationRule.SubRules.DisplayName;
                            }
                            else
                            {
                                missingFields = missingFields + ExportStrings.FieldNameSeparator() + migrationRule.SubRules.DisplayName;
                            }
                            ruleMessage = ExportStrings.MissingFieldsPrefix() + missingFields + ExportStrings.MissingFieldsSuffix();
                            ExportLogger.GetInstance().WriteToLog(ExportStrings.LogSource(), ExportStrings.RuleFieldWarningTitle(), ruleMessage);
                        }
                    }
                    // Every rule adds its InternalRule and ValueSeparator. itemRuleQuery is
                    // reassigned and trimmed on each pass, so after the last rule it holds the
                    // whole joined text.
                    ruleQuery.Append(migrationRule.InternalRule + ExportStrings.ValueSeparator());
                    itemRuleQuery = ruleQuery.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                // Errors are logged under the item-rule title. itemRuleQuery keeps the rules
                // joined before the failure.
                ExportLogger.GetInstance().WriteToLog(ExportStrings.LogSource(), ExportStrings.ItemRuleErrorTitle(), ex.Message);
            }
        }

        /// <summary>
        /// Returns true for eight type names. Plain text and note types are among them, so a
        /// Contains on those fields also splits the value on ';'.
        /// </summary>
        private static bool IsMultiValueType(string type)
        {
            return type == ExportStrings.LookupType()
                || type == ExportStrings.TextType()
                || type == ExportStrings.UserType()
                || type == ExportStrings.LookupMultiType()
                || type == ExportStrings.ChoiceType()
                || type == ExportStrings.NoteType()
                || type == ExportStrings.PersonGroupType()
                || type == ExportStrings.UserMultiType();
        }

        /// <summary>
        /// The rule type selects a family, and the field type must belong to the same family. In
        /// the number family, the field side also accepts Counter. Any rule type outside these
        /// families is compatible with every field type. For example, a Number rule against a
        /// Counter field gives true, and a DateTime rule against a Text field gives false.
        /// </summary>
        private bool IsFieldTypeCompatible(string fieldType, string ruleType)
        {
            bool isCompatible = false;
            try
            {
                // The Text, Note and Choice rule types all accept any of the three text-like field
                // types.
                if (ruleType == ExportStrings.TextType() || ruleType == ExportStrings.NoteType() || ruleType == ExportStrings.ChoiceType())
                {
                    isCompatible = fieldType == ExportStrings.TextType() || fieldType == ExportStrings.NoteType() || fieldType == ExportStrings.ChoiceType();
                }
                else if (ruleType == ExportStrings.LookupType() || ruleType == ExportStrings.LookupMultiType())
                {
                    isCompatible = fieldType == ExportStrings.LookupType() || fieldType == ExportStrings.LookupMultiType();
                }
                else if (ruleType == ExportStrings.DateTimeType())
                {
                    isCompatible = fieldType == ExportStrings.DateTimeType();
                }
                else if (ruleType == ExportStrings.NumberType() || ruleType == ExportStrings.CurrencyType() || ruleType == ExportStrings.IntegerType())
                {
                    isCompatible = fieldType == ExportStrings.NumberType() || fieldType == ExportStrings.CurrencyType() || fieldType == ExportStrings.IntegerType() || fieldType == ExportStrings.CounterType();
                }
                else if (ruleType == ExportStrings.UserType() || ruleType == ExportStrings.UserMultiType() || ruleType == ExportStrings.PersonGroupType())
                {
                    isCompatible = fieldType == ExportStrings.UserType() || fieldType == ExportStrings.UserMultiType() || fieldType == ExportStrings.PersonGroupType();
                }
                else
                {
                    // Rule types with no family here, including boolean and file types, are not
                    // type-checked.
                    isCompatible = true;
                }
            }
            catch (Exception ex)
            {
                // A failure during the check counts as incompatible and is logged under the
                // type-check title.
                isCompatible = false;
                ExportLogger.GetInstance().WriteToLog(ExportStrings.LogSource(), ExportStrings.TypeCheckErrorTitle(), ex.Message);
            }
            return isCompatible;
        }

        /// <summary>
        /// Lowercases the input and maps three spellings to TrueValue and three to FalseValue. Any
        /// other input gives an empty string. A null value throws from ToLower, and the calling
        /// builder's catch logs it.
        /// </summary>
        private string NormalizeBooleanValue(string value)
        {
            string normalizedValue = string.Empty;
            string loweredValue = value.ToLower();
            if (loweredValue == ExportStrings.TrueAlias1() || loweredValue == ExportStrings.TrueValue() || loweredValue == ExportStrings.TrueAlias2())
            {
                normalizedValue = ExportStrings.TrueValue();
            }
            else if (loweredValue == ExportStrings.FalseAlias1() || loweredValue == ExportStrings.FalseValue() || loweredValue == ExportStrings.FalseAlias2())
            {
                normalizedValue = ExportStrings.FalseValue();
            }
            return normalizedValue;
        }

        /// <summary>
        /// Drops the pending metadata row and empties itemAttributeMetaDynamic. Setting newRow to
        /// null makes the next UpdateItemMetaDynamics create a fresh row. The UpdateOutput methods
        /// begin with these same steps.
        /// </summary>
        private void ClearAttributeRow()
        {
            if (newRow != null)
            {
                newRow.Delete();
                newRow = null;
            }
            if (itemAttributeMetaDynamic != null)
            {
                itemAttributeMetaDynamic.Rows.Clear();
            }
        }

        /// <summary>
        /// Copies itemRuleQuery into ItemToken and replaces up to four placeholders in a fixed
        /// order: modified, modified-increment, created, increment. The values come from the target
        /// file's own times or from its row in TaskLoggingTable. ItemTokenExists ends up true when
        /// any placeholder was present.
        /// </summary>
        private void UpdateOutputFilePath(SPFile resultRules)
        {
            try
            {
                // The flag and the metadata row state are reset first, so nothing from the
                // previous target carries into this one.
                ItemTokenExists = false;
                if (newRow != null)
                {
                    newRow.Delete();
                    newRow = null;
                }
                if (itemAttributeMetaDynamic != null)
                {
                    itemAttributeMetaDynamic.Rows.Clear();
                }

                ItemToken = itemRuleQuery.ToString();
                if (ItemToken.Contains(ExportStrings.ModifiedToken()))
                {
                    ItemTokenExists = true;
                    // isDateFilterUsed is only ever set here, never cleared, so once true it stays
                    // true for later calls.
                    if (rule.ItemRuleSettings.MigrateIfRuleSatisfied) isDateFilterUsed = true;
                    // An existing file gives its modified time plus one second, and a missing file
                    // gives DateTime.MinValue. The value is formatted with TokenDateFormat. For
                    // example, a file modified at 10:15:30 puts 10:15:31 into the placeholder.
                    var time = resultRules.Exists ? resultRules.TimeModified.AddSeconds(1) : DateTime.MinValue;
                    ItemToken = ItemToken.Replace(ExportStrings.ModifiedToken(), ExportStrings.DateTokenStart() + time.ToString(ExportStrings.TokenDateFormat()) + ExportStrings.ClosingSuffix());
                }
                if (ItemToken.Contains(ExportStrings.ModifiedIncrementToken()))
                {
                    ItemTokenExists = true;
                    DataRow[] dataRows = null;
                    var dataRowStringValue = "";
                    modifiedByFilter = string.Empty;
                    // ResetStatus is called on the target before its Exists value is read in this
                    // block.
                    resultRules.ResetStatus();
                    if (resultRules.Exists)
                    {
                        // The log row is looked up by the escaped absolute URL, and exactly one
                        // match is required. Column 1 holds the time text and column 3 the
                        // modified-by value. The time text is also parsed into dataFilter using
                        // the current culture, and a failed parse leaves dataFilter at
                        // DateTime.MinValue. No row, several rows or a missing file fall back to
                        // DateTime.MinValue as text in the current culture.
                        dataRows = TaskLoggingTable.Select(ExportStrings.AbsoluteUrlFilter() + StringHelper.Escape(resultRules.AbsoluteUrl));
                        if (dataRows != null && dataRows.Length == 1)
                        {
                            var itemArray = dataRows[0].ItemArray;
                            dataRowStringValue = itemArray[1].ToString();
                            modifiedByFilter = itemArray[3].ToString();
                            DateTime.TryParse(dataRowStringValue, out dataFilter);
                        }
                        else
                            dataRowStringValue = DateTime.MinValue.ToString();
                    }
                    else
                        dataRowStringValue = DateTime.MinValue.ToString();

                    // The modified-by field is cleared above and set only when a log row is
                    // read, so a value from an earlier call is never used.
                    if (!string.IsNullOrEmpty(modifiedByFilter))
                    {
                        // With a modified-by value, the placeholder becomes the time text, then
                        // ModifiedByFilterPart, then that value. Without one, the time text is
                        // followed by SystemAccountFilterPart.
                        ItemToken = ItemToken.Replace(ExportStrings.ModifiedIncrementToken(), ExportStrings.DateTokenStart() + dataRowStringValue + ExportStrings.ModifiedByFilterPart() + modifiedByFilter);
                    }
                    else
                        ItemToken = ItemToken.Replace(ExportStrings.ModifiedIncrementToken(), ExportStrings.DateTokenStart() + dataRowStringValue + ExportStrings.SystemAccountFilterPart());
                }
                if (ItemToken.Contains(ExportStrings.CreatedToken()))
                {
                    ItemTokenExists = true;
                    if (rule.ItemRuleSettings.MigrateIfRuleSatisfied) isDateFilterUsed = true;
                    // The created time is handled like the modified time, one second later than
                    // the file's value, but in this overload it is wrapped in CreatedTokenStart.
                    var time = resultRules.Exists ? resultRules.TimeCreated.AddSeconds(1) : DateTime.MinValue;
                    ItemToken = ItemToken.Replace(ExportStrings.CreatedToken(), ExportStrings.CreatedTokenStart() + time.ToString(ExportStrings.TokenDateFormat()) + ExportStrings.ClosingSuffix());
                }
                // The increment placeholder reads only column 1 of the matching log row. Here
                // ResetStatus is not called, and dataFilter and modifiedByFilter are not touched.
                if (ItemToken.Contains(ExportStrings.IncrementToken()))
                {
                    ItemTokenExists = true;
                    DataRow[] dataRows = null;
                    var dataRowStringValue = "";
                    if (resultRules.Exists)
                    {
                        dataRows = TaskLoggingTable.Select(ExportStrings.AbsoluteUrlFilter() + StringHelper.Escape(resultRules.AbsoluteUrl));
                        if (dataRows != null && dataRows.Length == 1)
                        {
                            var itemArray = dataRows[0].ItemArray;
                            dataRowStringValue = itemArray[1].ToString();
                        }
                        else
                            dataRowStringValue = DateTime.MinValue.ToString();
                    }
                    else
                        dataRowStringValue = DateTime.MinValue.ToString();

                    // The time text, or DateTime.MinValue as text, is placed between
                    // IncrementTokenStart and ClosingSuffix.
                    ItemToken = ItemToken.Replace(ExportStrings.IncrementToken(), ExportStrings.IncrementTokenStart() + dataRowStringValue + ExportStrings.ClosingSuffix());
                }
            }
            catch (Exception ex)
            {
                // After an exception, ItemToken keeps the replacements made before it.
                ExportLogger.GetInstance().WriteToLog(ExportStrings.TokenLogSource(), ExportStrings.FileTokenErrorTitle(), ex.Message);
            }
        }

        /// <summary>
        /// The same placeholder steps as the SPFile overload, using a list item's times and log
        /// row. One difference: the created time here is wrapped in IncrementTokenStart.
        /// </summary>
        private void UpdateOutputFilePath(SPListItem resultRules)
        {
            try
            {
                ItemTokenExists = false;
                if (newRow != null)
                {
                    newRow.Delete();
                    newRow = null;
                }
                if (itemAttributeMetaDynamic != null)
                {
                    itemAttributeMetaDynamic.Rows.Clear();
                }

                ItemToken = itemRuleQuery.ToString();
                if (ItemToken.Contains(ExportStrings.ModifiedToken()))
                {
                    ItemTokenExists = true;
                    if (rule.ItemRuleSettings.MigrateIfRuleSatisfied) isDateFilterUsed = true;
                    // A missing item gives DateTime.MinValue. Otherwise the item's modified time
                    // plus one second, in TokenDateFormat, goes into the placeholder.
                    var time = resultRules.Exists ? resultRules.TimeModified.AddSeconds(1) : DateTime.MinValue;
                    ItemToken = ItemToken.Replace(ExportStrings.ModifiedToken(), ExportStrings.DateTokenStart() + time.ToString(ExportStrings.TokenDateFormat()) + ExportStrings.ClosingSuffix());
                }
                if (ItemToken.Contains(ExportStrings.ModifiedIncrementToken()))
                {
                    DataRow[] dataRows = null;
                    var dataRowStringValue = "";
                    modifiedByFilter = string.Empty;
                    ItemTokenExists = true;
                    // As in the file overload, the status is reset before Exists is read.
                    // modifiedByFilter was cleared just above, so it is set only from a row found
                    // in this call.
                    resultRules.ResetStatus();
                    if (resultRules.Exists)
                    {
                        // Exactly one log row matching the item's escaped URL supplies the time
                        // text (column 1), the modified-by value (column 3) and dataFilter.
                        // Otherwise DateTime.MinValue as text is used.
                        dataRows = TaskLoggingTable.Select(ExportStrings.AbsoluteUrlFilter() + StringHelper.Escape(resultRules.AbsoluteUrl));
                        if (dataRows != null && dataRows.Length == 1)
                        {
                            var itemArray = dataRows[0].ItemArray;
                            dataRowStringValue = itemArray[1].ToString();
                            modifiedByFilter = itemArray[3].ToString();
                            DateTime.TryParse(dataRowStringValue, out dataFilter);
                        }
                        else
                            dataRowStringValue = DateTime.MinValue.ToString();
                    }
                    else
                        dataRowStringValue = DateTime.MinValue.ToString();

                    if (!string.IsNullOrEmpty(modifiedByFilter))
                    {
                        // A non-empty modified-by value is added after ModifiedByFilterPart.
                        // Otherwise SystemAccountFilterPart follows the time text.
                        ItemToken = ItemToken.Replace(ExportStrings.ModifiedIncrementToken(), ExportStrings.DateTokenStart() + dataRowStringValue + ExportStrings.ModifiedByFilterPart() + modifiedByFilter);
                    }
                    else
                        ItemToken = ItemToken.Replace(ExportStrings.ModifiedIncrementToken(), ExportStrings.DateTokenStart() + dataRowStringValue + ExportStrings.SystemAccountFilterPart());
                }
                if (ItemToken.Contains(ExportStrings.CreatedToken()))
                {
                    ItemTokenExists = true;
                    if (rule.ItemRuleSettings.MigrateIfRuleSatisfied) isDateFilterUsed = true;
                    var time = resultRules.Exists ? resultRules.TimeCreated.AddSeconds(1) : DateTime.MinValue;
                    // The created time plus one second is wrapped in IncrementTokenStart and
                    // ClosingSuffix.
                    ItemToken = ItemToken.Replace(ExportStrings.CreatedToken(), ExportStrings.IncrementTokenStart() + time.ToString(ExportStrings.TokenDateFormat()) + ExportStrings.ClosingSuffix());
                }
                if (ItemToken.Contains(ExportStrings.IncrementToken()))
                {
                    ItemTokenExists = true;
                    DataRow[] dataRows = null;
                    var dataRowStringValue = "";
                    if (resultRules.Exists)
                    {
                        // Only the time text from a single matching log row is used, and zero or
                        // several rows give DateTime.MinValue as text.
                        dataRows = TaskLoggingTable.Select(ExportStrings.AbsoluteUrlFilter() + StringHelper.Escape(resultRules.AbsoluteUrl));
                        if (dataRows != null && dataRows.Length == 1)
                        {
                            var itemArray = dataRows[0].ItemArray;
                            dataRowStringValue = itemArray[1].ToString();
                        }
                        else
                            dataRowStringValue = DateTime.MinValue.ToString();
                    }
                    else
                        dataRowStringValue = DateTime.MinValue.ToString();

                    ItemToken = ItemToken.Replace(ExportStrings.IncrementToken(), ExportStrings.IncrementTokenStart() + dataRowStringValue + ExportStrings.ClosingSuffix());
                }
            }
            catch (Exception ex)
            {
                // Errors are logged under the list-item title, and ItemToken keeps its partial
                // replacements.
                ExportLogger.GetInstance().WriteToLog(ExportStrings.TokenLogSource(), ExportStrings.ListItemTokenErrorTitle(), ex.Message);
            }
        }

        /// <summary>
        /// Fills FolderToken from folderRuleQuery with the target folder's times and its log row.
        /// It sets the shared ItemTokenExists flag. It does not touch isDateFilterUsed,
        /// modifiedByFilter or dataFilter.
        /// </summary>
        private void UpdateOutputFolderPath(SPFolder resultRules)
        {
            try
            {
                ItemTokenExists = false;
                if (newRow != null)
                {
                    newRow.Delete();
                    newRow = null;
                }
                if (itemAttributeMetaDynamic != null)
                {
                    itemAttributeMetaDynamic.Rows.Clear();
                }

                FolderToken = folderRuleQuery.ToString();
                // Each block tests for the shared placeholder but replaces the folder-specific
                // one, so the text changes only where the folder-specific form appears.
                if (FolderToken.Contains(ExportStrings.ModifiedToken()))
                {
                    ItemTokenExists = true;
                    // An existing folder gives its modified time plus one second, and a missing
                    // folder gives DateTime.MinValue.
                    var time = resultRules.Exists ? resultRules.TimeModified.AddSeconds(1) : DateTime.MinValue;
                    FolderToken = FolderToken.Replace(ExportStrings.FolderModifiedToken(), ExportStrings.DateTokenStart() + time.ToString(ExportStrings.TokenDateFormat()) + ExportStrings.ClosingSuffix());
                }
                if (FolderToken.Contains(ExportStrings.ModifiedIncrementToken()))
                {
                    DataRow[] dataRows = null;
                    var dataRowStringValue = "";
                    ItemTokenExists = true;
                    // The folder's status is reset before its Exists value is read for the log
                    // lookup.
                    resultRules.ResetStatus();
                    if (resultRules.Exists)
                    {
                        // A single log row matching the folder's escaped URL supplies the time
                        // text from column 1. Otherwise DateTime.MinValue as text is used.
                        dataRows = TaskLoggingTable.Select(ExportStrings.AbsoluteUrlFilter() + StringHelper.Escape(resultRules.AbsoluteUrl));
                        if (dataRows != null && dataRows.Length == 1)
                        {
                            var itemArray = dataRows[0].ItemArray;
                            dataRowStringValue = itemArray[1].ToString();
                        }
                        else
                        {
                            dataRowStringValue = DateTime.MinValue.ToString();
                        }
                    }
                    else
                        dataRowStringValue = DateTime.MinValue.ToString();

                    // The folder modified-increment replacement is the time text followed by
                    // ClosingSuffix, with no modified-by part.
                    FolderToken = FolderToken.Replace(ExportStrings.FolderModifiedIncrementToken(), ExportStrings.DateTokenStart() + dataRowStringValue + ExportStrings.ClosingSuffix());
                }
                if (FolderToken.Contains(ExportStrings.CreatedToken()))
                {
                    ItemTokenExists = true;
                    var time = resultRules.Exists ? resultRules.TimeCreated.AddSeconds(1) : DateTime.MinValue;
                    // The folder's created time plus one second is wrapped in IncrementTokenStart
                    // and ClosingSuffix.
                    FolderToken = FolderToken.Replace(ExportStrings.FolderCreatedToken(), ExportStrings.IncrementTokenStart() + time.ToString(ExportStrings.TokenDateFormat()) + ExportStrings.ClosingSuffix());
                }
                if (FolderToken.Contains(ExportStrings.IncrementToken()))
                {
                    ItemTokenExists = true;
                    DataRow[] dataRows = null;
                    var dataRowStringValue = "";
                    if (resultRules.Exists)
                    {
                        dataRows = TaskLoggingTable.Select(ExportStrings.AbsoluteUrlFilter() + StringHelper.Escape(resultRules.AbsoluteUrl));
                        if (dataRows != null && dataRows.Length == 1)
                        {
                            var itemArray = dataRows[0].ItemArray;
                            dataRowStringValue = itemArray[1].ToString();
                        }
                        else
                            dataRowStringValue = DateTime.MinValue.ToString();
                    }
                    else
                        dataRowStringValue = DateTime.MinValue.ToString();

                    // The folder increment placeholder gets the logged time text between
                    // IncrementTokenStart and ClosingSuffix.
                    FolderToken = FolderToken.Replace(ExportStrings.FolderIncrementToken(), ExportStrings.IncrementTokenStart() + dataRowStringValue + ExportStrings.ClosingSuffix());
                }
            }
            catch (Exception ex)
            {
                // Errors are logged under the folder-token title, and FolderToken keeps its
                // partial replacements.
                ExportLogger.GetInstance().WriteToLog(ExportStrings.TokenLogSource(), ExportStrings.FolderTokenErrorTitle(), ex.Message);
            }
        }

        /// <summary>
        /// Runs only when fileAttributeInc is set. The first call after a reset creates newRow from
        /// itemAttributeMetaDynamic's schema, and each call overwrites its values with those of the
        /// given row. The row is not added to the table here. A null argument leaves newRow as it
        /// was. Assigning ItemArray throws when the source row has more values than the table has
        /// columns, and that error is logged.
        /// </summary>
        private void UpdateItemMetaDynamics(DataRow rows)
        {
            if (fileAttributeInc)
            {
                try
                {
                    if (itemAttributeMetaDynamic != null)
                    {
                        if (newRow == null)
                            newRow = itemAttributeMetaDynamic.NewRow();
                        if (rows != null)
                        {
                            var itemArray = rows.ItemArray;
                            newRow.ItemArray = itemArray;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetInstance().WriteToLog(ExportStrings.TokenLogSource(), ExportStrings.CopyRowErrorTitle(), ex.Message);
                }
            }
        }
    }
}
