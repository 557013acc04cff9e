/*
 * Builds one query string from a list of export rules. ApplyRules feeds the rules in order to
 * ApplyExportRule. For each rule, ParseRule splits the rule text into a join token, field,
 * operator and value. The result is either a single RuleExpression or a RuleGroup nested around
 * the tree built from the earlier rules. ParseRule resolves the field through ParseFieldType and
 * FindColumn, then normalizes the value by field type in FormatValue, while relative date filters
 * take their bounds from GetDateRange. The rule tree moves between rules through by-ref
 * parameters; static fields hold the time offset, version mode, user resolver and last matched
 * token for every caller. Many methods log exceptions instead of throwing and leave an empty,
 * null, false or unchanged result.
 */
using StringTable = ListExport.StringTable;
using LogProvider = Diagnostics.LogProvider;

namespace App.ExportFilters {
    using System;
    using System.Collections.Generic;
    using System.Web;

    public partial class CamlRuleBuilder
    {
        /// <summary>
        /// Shared by every caller. Only the value 1 changes behaviour: it picks a different type
        /// name for map entries 0 to 2 in ParseFieldType.
        /// </summary>
        private static int versionMode;
        /// <summary>
        /// Minutes subtracted from parsed date values in FormatValue and NormalizeValue before the
        /// date part is taken. It is static, so every rule in the process uses the same offset.
        /// </summary>
        private static int timeOffsetMinutes;
        /// <summary>
        /// Last token chosen by FindMatchingToken, and the source for TrimmedMatch and
        /// GetMatchedTokens. It starts empty, so those two return an empty result until
        /// FindMatchingToken has run.
        /// </summary>
        private static string matchedToken = string.Empty;

        /// <summary>
        /// Stores the first of four table strings found in value into matchedToken and returns it.
        /// If none is found, it stores the fourth as the default.
        /// </summary>
        public static string FindMatchingToken(string value)
        {
            try
            {
                string str2 = StringTable.ReadStringAt274Len14();
                string str3 = StringTable.ReadStringAt278Len10();
                string str4 = StringTable.ReadStringAt9010Len12();
                string str5 = StringTable.ReadStringAt8532Len10();
                // The order of the checks decides ties: str2 is tested before str5 and str3, so a
                // value containing both str2 and str5 yields str2. Reordering these branches
                // changes which token wins.
                if (value.Contains(str2))
                {
                    matchedToken = str2;
                }
                else if (value.Contains(str5))
                {
                    matchedToken = str5;
                }
                else if (value.Contains(str3))
                {
                    matchedToken = str3;
                }
                else
                {
                    matchedToken = str4;
                }
            }
            catch (Exception exception)
            {
                // When value is null, Contains throws and ends up here. matchedToken is not
                // touched, so the token from the previous call is returned.
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt28092Len32(), exception.Message);
            }
            return matchedToken;
        }

        /// <summary>
        /// Picks between the same first and fallback strings that FindMatchingToken uses, depending
        /// only on whether value contains д(). It does not change matchedToken. There is no catch,
        /// so a null value throws to the caller.
        /// </summary>
        public static string ResolveDefaultToken(string value)
        {
            string str = StringTable.ReadStringAt274Len14();
            string str2 = StringTable.ReadStringAt9010Len12();
            if (value.Contains(StringTable.д()))
            {
                return str2;
            }
            return str;
        }

        /// <summary>
        /// Strips spaces and parentheses from both ends of the last matched token. The stored field
        /// keeps its original text.
        /// </summary>
        public static string TrimmedMatch
        {
            get
            {
                return matchedToken.Trim(new char[] { ' ', '(', ')' });
            }
        }

        /// <summary>
        /// Wraps the current matchedToken in a one-element array. It always has exactly one entry,
        /// even when that entry is empty.
        /// </summary>
        public static string[] GetMatchedTokens()
        {
            string[] strArray = new string[] { matchedToken };
            return strArray;
        }

        /// <summary>
        /// Multiplies a whole-number string by 1024 and returns the product as text. For example,
        /// "5" gives "5120". Zero or a negative number gives an empty string.
        /// </summary>
        public static string ToKilobytes(string value)
        {
            string str = string.Empty;
            try
            {
                // Convert.ToInt64 throws on text such as "1.5" or "abc", and the catch then
                // returns the empty string. A null value converts to 0 and also ends as empty.
                double num = Convert.ToInt64(value);
                if (num > 0.0)
                {
                    str = (num * 1024.0).ToString();
                }
            }
            catch (Exception exception)
            {
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt44434Len40(), exception.Message);
            }
            return str;
        }

        /// <summary>
        /// Splits on ';', drops parts that are empty once '#', space and ';' are trimmed, and joins
        /// the rest with a table separator. For example, "1;#A;#B" gives the parts "1", "#A" and
        /// "#B", which are trimmed to "1", "A" and "B".
        /// </summary>
        public static string JoinTrimmedValues(string value)
        {
            string str = string.Empty;
            string[] strArray = value.Split(new char[] { ';' });
            char[] trimChars = new char[] { '#', ' ', ';' };
            // A value without ';' splits into one part and is returned untouched, with no
            // trimming. A null value throws, since there is no catch here.
            if (strArray.Length > 1)
            {
                foreach (string str2 in strArray)
                {
                    if (!string.IsNullOrEmpty(str2.Trim(trimChars)))
                    {
                        str = str + str2.Trim(trimChars) + StringTable.ReadStringAt564Len4();
                    }
                }
                // The separator is appended after every kept part. The final TrimEnd removes any
                // trailing '#', space or ';' left at the end of the joined text.
                return str.TrimEnd(trimChars);
            }
            return value;
        }

        /// <summary>
        /// Adds one rule to the running filter. expression holds a single comparison and composite
        /// holds a grouped tree; both are carried between calls by ApplyRules. query is rebuilt
        /// from whichever object changed, wrapped in the same prefix and suffix strings. skipped is
        /// only ever set to true here.
        /// </summary>
        public static void ApplyExportRule(Pelvera.SPListX.Exporting.Model.ExportRules rule, ref RuleExpression expression, ref CompositeRule composite, ref string query, RemoteSiteModel.ColumnDefinitions columns, ref bool skipped)
        {
            try
            {
                string joinOperator = string.Empty;
                string fieldName = string.Empty;
                string fieldValue = string.Empty;
                string fieldType = string.Empty;
                string operatorText = string.Empty;
                // The parse runs only when DisplayRule has text, but it reads InternalRule. With
                // an empty DisplayRule, every part stays empty and later branches work on empty
                // strings.
                if (!string.IsNullOrEmpty(rule.DisplayRule))
                {
                    ParseRule(rule.InternalRule, ref joinOperator, ref fieldName, ref fieldType, ref fieldValue, ref operatorText, columns);
                }
                // A non-null composite wins over expression, so once a group exists every later
                // rule extends that group rather than the single expression.
                if (composite != null)
                {
                    // Selects the CompositeRule overload. If it returns null for an unknown join
                    // or operator, composite becomes null and query keeps its previous text.
                    composite = BuildCompositeRule(composite, joinOperator, operatorText, fieldName, fieldType, fieldValue);
                    if (composite != null)
                    {
                        query = StringTable.ReadStringAt2488Len14() + composite.ToCaml() + StringTable.ReadStringAt2600Len16();
                    }
                    // A rule with no join token ends the current chain. Both objects are cleared
                    // so the next rule starts a fresh tree, while query still holds the text built
                    // so far.
                    if (string.IsNullOrEmpty(joinOperator))
                    {
                        composite = null;
                        expression = null;
                    }
                }
                else if ((composite == null) && (expression != null))
                {
                    // C# overload resolution picks the RuleExpression overload here, because
                    // expression is typed RuleExpression. The earlier single comparison becomes
                    // the left side of a new group.
                    composite = BuildCompositeRule(expression, joinOperator, operatorText, fieldName, fieldType, fieldValue);
                    if (composite != null)
                    {
                        query = StringTable.ReadStringAt2488Len14() + composite.ToCaml() + StringTable.ReadStringAt2600Len16();
                    }
                }
                else if (rule.DisplayRule.Contains(StringTable.ReadStringAt118Len14()))
                {
                    // Takes the text after the last о() in DisplayRule and drops its final
                    // character. For example, with a length of 20 and о() at index 10, the slice
                    // starts at 11 and has length 19 − 11 = 8.
                    operatorText = rule.DisplayRule.Substring(rule.DisplayRule.LastIndexOf(StringTable.о()) + 1, (rule.DisplayRule.Length - 1) - (rule.DisplayRule.LastIndexOf(StringTable.о()) + 1));
                    DateTime time;
                    DateTime time2;
                    // The two single-day cases produce an Eq on the end date from GetDateRange,
                    // which is midnight of the chosen day formatted with Җ(). The start output is
                    // unused and stays DateTime.MinValue for these ranges.
                    if (string.Equals(operatorText, StringTable.ReadStringAt39416Len10(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        GetDateRange(DateRangeEnum.ChangedOnToday, out time, out time2);
                        // This branch keeps the field type found by ParseRule, while the next
                        // branch passes Ү(), the same type string FormatValue treats as a date.
                        expression = RuleExpression.Eq(fieldName, fieldType, time2.ToString(StringTable.Җ()));
                        query = StringTable.ReadStringAt2488Len14() + expression.ToCaml() + StringTable.ReadStringAt2600Len16();
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt38738Len18(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        GetDateRange(DateRangeEnum.ChangedOnYesterday, out time, out time2);
                        // After this, expression is set and composite is still null, so a
                        // following rule with a join token combines with this date comparison.
                        expression = RuleExpression.Eq(fieldName, StringTable.Ү(), time2.ToString(StringTable.Җ()));
                        query = StringTable.ReadStringAt2488Len14() + expression.ToCaml() + StringTable.ReadStringAt2600Len16();
                    }
                    else if (operatorText.Contains(StringTable.ReadStringAt43390Len70()))
                    {
                        // Only the skipped flag is set here. query and the rule tree stay as they
                        // were.
                        skipped = true;
                    }
                    else
                    {
                        // Names that BuildDateRangeRule does not know return null and leave query
                        // unchanged. A known range becomes composite, so later joined rules extend
                        // it.
                        composite = BuildDateRangeRule(operatorText, fieldName);
                        if (composite != null)
                        {
                            query = StringTable.ReadStringAt2488Len14() + composite.ToCaml() + StringTable.ReadStringAt2600Len16();
                        }
                    }
                }
                else
                {
                    // A rule with no earlier tree becomes a single expression. An operator that
                    // BuildExpression does not recognise clears the query outright instead of
                    // keeping older text.
                    expression = BuildExpression(operatorText, fieldName, fieldType, fieldValue);
                    if (expression != null)
                    {
                        query = StringTable.ReadStringAt2488Len14() + expression.ToCaml() + StringTable.ReadStringAt2600Len16();
                    }
                    else
                    {
                        // expression is already null at this point, so the next rule also starts
                        // without a tree.
                        query = string.Empty;
                    }
                }
            }
            catch (Exception exception)
            {
                // Any exception, such as a null DisplayRule or rule, empties the whole query and
                // marks the rule as skipped. The ref objects keep whatever they held before the
                // failure.
                query = string.Empty;
                skipped = true;
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt41416Len36(), exception.Message);
            }
        }

        /// <summary>
        /// Joins the previous single expression with a new comparison. The first join operator
        /// chooses the JoinAnd group and the second chooses JoinOr. An unknown join or operator returns
        /// null, and the caller then keeps the query it had.
        /// </summary>
        private static CompositeRule BuildCompositeRule(RuleExpression left, string joinOperator, string operatorText, string fieldName, string fieldType, string fieldValue)
        {
            CompositeRule result = null;
            try
            {
                // All join and operator checks here use ordinal, case-sensitive equality.
                // ParseRule rewrites only з() and и() to their exact casing, so the other
                // operators must already match exactly.
                if (string.Equals(joinOperator, StringTable.в()))
                {
                    if (string.Equals(operatorText, StringTable.ReadStringAt968Len2()))
                    {
                        // left is always placed first in the group, so the earlier rules come
                        // before the new comparison in the produced tree.
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.Eq(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt32Len2()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.Lt(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt6Len2()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.GreaterThan(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt40202Len4()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bq(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt29620Len4()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bp(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.і()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bo(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.з()))
                    {
                        // Every occurrence of ұ() is removed, not just a leading one, before the
                        // value goes to Contains. The same removal happens in the я(), ё() and и()
                        // branches.
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.Contains(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.а()))
                    {
                        // The а() and б() branches pass only the field name; ParseRule leaves
                        // fieldValue empty for these operators.
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.br(fieldName) });
                    }
                    else if (string.Equals(operatorText, StringTable.б()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.IsNotNull(fieldName) });
                    }
                    else if (string.Equals(operatorText, StringTable.я()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ё()))
                    {
                        // The StartsWith test only chooses bs or Contains; in both branches the
                        // marker character is then removed from the value.
                        if (fieldValue.StartsWith(StringTable.ұ()))
                        {
                            if (fieldValue.Contains(StringTable.ұ()))
                            {
                                fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                            }
                            result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                        }
                        else
                        {
                            if (fieldValue.Contains(StringTable.ұ()))
                            {
                                fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                            }
                            result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.Contains(fieldName, fieldType, fieldValue) });
                        }
                    }
                    else if (string.Equals(operatorText, StringTable.и()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                    }
                }
                else if (string.Equals(joinOperator, StringTable.д()))
                {
                    // This block mirrors the one above with JoinOr in place of JoinAnd. A change
                    // to one operator branch must be made in both blocks, and in the CompositeRule
                    // overload and BuildExpression as well.
                    if (string.Equals(operatorText, StringTable.ReadStringAt968Len2()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.Eq(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt32Len2()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.Lt(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt6Len2()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.GreaterThan(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt40202Len4()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bq(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt29620Len4()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bp(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.і()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bo(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.з()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.Contains(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.а()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.br(fieldName) });
                    }
                    else if (string.Equals(operatorText, StringTable.б()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.IsNotNull(fieldName) });
                    }
                    else if (string.Equals(operatorText, StringTable.я()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ё()))
                    {
                        if (fieldValue.StartsWith(StringTable.ұ()))
                        {
                            if (fieldValue.Contains(StringTable.ұ()))
                            {
                                fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                            }
                            result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                        }
                        else
                        {
                            if (fieldValue.Contains(StringTable.ұ()))
                            {
                                fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                            }
                            result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.Contains(fieldName, fieldType, fieldValue) });
                        }
                    }
                    else if (string.Equals(operatorText, StringTable.и()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                    }
                }
            }
            catch (Exception exception)
            {
                // A failure inside a branch returns null, the same as an unknown operator, so
                // ApplyExportRule leaves query as it was.
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt39426Len56(), exception.Message);
            }
            return result;
        }

        /// <summary>
        /// Same branches as the RuleExpression overload, but left is an existing group. Each call
        /// wraps the whole tree, so three joined rules give Join(Join(e1, e2), e3), nesting to the
        /// left.
        /// </summary>
        private static CompositeRule BuildCompositeRule(CompositeRule left, string joinOperator, string operatorText, string fieldName, string fieldType, string fieldValue)
        {
            CompositeRule result = null;
            try
            {
                // A join token that matches neither в() nor д() skips both blocks and returns
                // null.
                if (string.Equals(joinOperator, StringTable.в()))
                {
                    if (string.Equals(operatorText, StringTable.ReadStringAt968Len2()))
                    {
                        // The existing group is passed as one member, so its own And or Or is kept
                        // and is not flattened into the new group.
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.Eq(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt32Len2()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.Lt(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt6Len2()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.GreaterThan(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt40202Len4()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bq(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt29620Len4()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bp(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.і()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bo(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.з()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.Contains(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.а()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.br(fieldName) });
                    }
                    else if (string.Equals(operatorText, StringTable.б()))
                    {
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.IsNotNull(fieldName) });
                    }
                    else if (string.Equals(operatorText, StringTable.я()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ё()))
                    {
                        if (fieldValue.StartsWith(StringTable.ұ()))
                        {
                            if (fieldValue.Contains(StringTable.ұ()))
                            {
                                fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                            }
                            result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                        }
                        else
                        {
                            if (fieldValue.Contains(StringTable.ұ()))
                            {
                                fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                            }
                            result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.Contains(fieldName, fieldType, fieldValue) });
                        }
                    }
                    else if (string.Equals(operatorText, StringTable.и()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinAnd(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                    }
                }
                else if (string.Equals(joinOperator, StringTable.д()))
                {
                    if (string.Equals(operatorText, StringTable.ReadStringAt968Len2()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.Eq(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt32Len2()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.Lt(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt6Len2()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.GreaterThan(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt40202Len4()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bq(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ReadStringAt29620Len4()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bp(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.і()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bo(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.з()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.Contains(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.а()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.br(fieldName) });
                    }
                    else if (string.Equals(operatorText, StringTable.б()))
                    {
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.IsNotNull(fieldName) });
                    }
                    else if (string.Equals(operatorText, StringTable.я()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                    }
                    else if (string.Equals(operatorText, StringTable.ё()))
                    {
                        if (fieldValue.StartsWith(StringTable.ұ()))
                        {
                            if (fieldValue.Contains(StringTable.ұ()))
                            {
                                fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                            }
                            result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                        }
                        else
                        {
                            if (fieldValue.Contains(StringTable.ұ()))
                            {
                                fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                            }
                            result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.Contains(fieldName, fieldType, fieldValue) });
                        }
                    }
                    else if (string.Equals(operatorText, StringTable.и()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        result = RuleGroup.JoinOr(new CompositeRule[] { left, RuleExpression.bs(fieldName, fieldType, fieldValue) });
                    }
                }
            }
            catch (Exception exception)
            {
                // The exception is logged with the same message string as the other overload, so
                // the log does not show which overload failed.
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt39426Len56(), exception.Message);
            }
            return result;
        }

        /// <summary>
        /// Normalizes value by fieldType through its ref parameters and returns false only when an
        /// exception was caught. fieldType and fieldName are read but never reassigned.
        /// </summary>
        private static bool NormalizeValue(ref string value, ref string fieldType, ref string fieldName)
        {
            bool flag = true;
            try
            {
                if (string.Equals(fieldType, StringTable.Ү()))
                {
                    DateTime minValue = DateTime.MinValue;
                    if (DateTime.TryParse(value, out minValue))
                    {
                        // For example, with an offset of 120, a parsed time of 00:30 moves to
                        // 22:30 on the previous day, so that earlier date is the one formatted
                        // with Җ(). A value that fails to parse is left unchanged.
                        value = minValue.AddMinutes(-TimeOffsetMinutes).Date.ToString(StringTable.Җ());
                    }
                }
                else if (string.Equals(fieldType, StringTable.ү()))
                {
                    // value.ToLower() uses the current culture, while the comparison itself is
                    // invariant. A value matching neither string is left as is.
                    if (string.Equals(value.ToLower(), StringTable.ReadStringAt20358Len6(), StringComparison.InvariantCulture))
                    {
                        value = StringTable.Қ();
                    }
                    else if (string.Equals(value.ToLower(), StringTable.ReadStringAt194Len4(), StringComparison.InvariantCulture))
                    {
                        value = StringTable.ң();
                    }
                }
                else if (string.Equals(fieldType, StringTable.ҳ()) && string.Equals(fieldName, StringTable.ReadStringAt4118Len30()))
                {
                    // Only the pairing of the ҳ() type with this one field name triggers the 1024
                    // multiplication.
                    value = ToKilobytes(value);
                }
            }
            catch (Exception exception)
            {
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt37932Len40(), exception.Message);
                // false tells the caller that value may be half-converted, since the ref
                // assignment happens before any later failure.
                flag = false;
            }
            return flag;
        }

        /// <summary>
        /// Maps an operator string to a single comparison with no join. An unknown operator returns
        /// null, and ApplyExportRule then empties the query.
        /// </summary>
        private static RuleExpression BuildExpression(string operatorText, string fieldName, string fieldType, string fieldValue)
        {
            RuleExpression expression = null;
            try
            {
                if (string.Equals(operatorText, StringTable.ReadStringAt968Len2()))
                {
                    expression = RuleExpression.Eq(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorText, StringTable.ReadStringAt6Len2()))
                {
                    expression = RuleExpression.GreaterThan(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorText, StringTable.ReadStringAt32Len2()))
                {
                    expression = RuleExpression.Lt(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorText, StringTable.і()))
                {
                    expression = RuleExpression.bo(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorText, StringTable.ReadStringAt40202Len4()))
                {
                    expression = RuleExpression.bq(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorText, StringTable.ReadStringAt29620Len4()))
                {
                    expression = RuleExpression.bp(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorText, StringTable.з()))
                {
                    // As in the grouped builders, every ұ() is stripped before the Contains, bs
                    // and и() comparisons are built.
                    if (fieldValue.Contains(StringTable.ұ()))
                    {
                        fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                    }
                    expression = RuleExpression.Contains(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorText, StringTable.а()))
                {
                    // а() and б() take no value, which matches ParseRule leaving fieldValue empty
                    // for them.
                    expression = RuleExpression.br(fieldName);
                }
                else if (string.Equals(operatorText, StringTable.б()))
                {
                    expression = RuleExpression.IsNotNull(fieldName);
                }
                else if (string.Equals(operatorText, StringTable.я()))
                {
                    if (fieldValue.Contains(StringTable.ұ()))
                    {
                        fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                    }
                    expression = RuleExpression.bs(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorText, StringTable.ё()))
                {
                    // The StartsWith test chooses bs or Contains, and the marker character is
                    // removed either way.
                    if (fieldValue.StartsWith(StringTable.ұ()))
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        expression = RuleExpression.bs(fieldName, fieldType, fieldValue);
                    }
                    else
                    {
                        if (fieldValue.Contains(StringTable.ұ()))
                        {
                            fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                        }
                        expression = RuleExpression.Contains(fieldName, fieldType, fieldValue);
                    }
                }
                else if (string.Equals(operatorText, StringTable.и()))
                {
                    if (fieldValue.Contains(StringTable.ұ()))
                    {
                        fieldValue = fieldValue.Replace(StringTable.ұ(), "");
                    }
                    expression = RuleExpression.bs(fieldName, fieldType, fieldValue);
                }
            }
            catch (Exception exception)
            {
                // A caught exception also returns null, so to the caller it looks the same as an
                // unknown operator.
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt36822Len54(), exception.Message);
            }
            return expression;
        }

        /// <summary>
        /// Turns a named date range into JoinAnd(bp on the start date, bq on the end date) for one
        /// field. Both dates come from GetDateRange and are formatted with Җ(). Range names are
        /// compared ignoring case.
        /// </summary>
        private static CompositeRule BuildDateRangeRule(string rangeName, string fieldName)
        {
            CompositeRule result = null;
            // The type string is fixed to Ү() here, whatever type the column has, so the range
            // comparisons are always built with that date type.
            string str = StringTable.Ү();
            try
            {
                DateTime time;
                DateTime time2;
                // Six names are recognised here. The single-day cases are handled in
                // ApplyExportRule, and any other name returns null.
                if (string.Equals(rangeName, StringTable.ReadStringAt42700Len18(), StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRange(DateRangeEnum.WithinThisWeek, out time, out time2);
                    // For example, if today is a Wednesday, WithinThisWeek gives a start three
                    // days back on Sunday and an end of today, both at midnight.
                    result = RuleGroup.JoinAnd(new CompositeRule[] { RuleExpression.bp(fieldName, str, time.ToString(StringTable.Җ())), RuleExpression.bq(fieldName, str, time2.ToString(StringTable.Җ())) });
                }
                else if (string.Equals(rangeName, StringTable.ReadStringAt40652Len20(), StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRange(DateRangeEnum.WithinThisMonth, out time, out time2);
                    result = RuleGroup.JoinAnd(new CompositeRule[] { RuleExpression.bp(fieldName, str, time.ToString(StringTable.Җ())), RuleExpression.bq(fieldName, str, time2.ToString(StringTable.Җ())) });
                }
                else if (string.Equals(rangeName, StringTable.ReadStringAt40184Len18(), StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRange(DateRangeEnum.WithinLastWeek, out time, out time2);
                    result = RuleGroup.JoinAnd(new CompositeRule[] { RuleExpression.bp(fieldName, str, time.ToString(StringTable.Җ())), RuleExpression.bq(fieldName, str, time2.ToString(StringTable.Җ())) });
                }
                else if (string.Equals(rangeName, StringTable.ReadStringAt39854Len20(), StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRange(DateRangeEnum.WithinLastMonth, out time, out time2);
                    result = RuleGroup.JoinAnd(new CompositeRule[] { RuleExpression.bp(fieldName, str, time.ToString(StringTable.Җ())), RuleExpression.bq(fieldName, str, time2.ToString(StringTable.Җ())) });
                }
                else if (string.Equals(rangeName, StringTable.ReadStringAt38254Len22(), StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRange(DateRangeEnum.LastOneWeek, out time, out time2);
                    result = RuleGroup.JoinAnd(new CompositeRule[] { RuleExpression.bp(fieldName, str, time.ToString(StringTable.Җ())), RuleExpression.bq(fieldName, str, time2.ToString(StringTable.Җ())) });
                }
                else if (string.Equals(rangeName, StringTable.ReadStringAt29776Len24(), StringComparison.InvariantCultureIgnoreCase))
                {
                    GetDateRange(DateRangeEnum.LastTwoWeek, out time, out time2);
                    result = RuleGroup.JoinAnd(new CompositeRule[] { RuleExpression.bp(fieldName, str, time.ToString(StringTable.Җ())), RuleExpression.bq(fieldName, str, time2.ToString(StringTable.Җ())) });
                }
            }
            catch (Exception exception)
            {
                // This log call passes rangeName and the message as an object array, so the
                // failing range name is recorded too.
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt45158Len48(), new object[] { rangeName, exception.Message });
            }
            return result;
        }

        /// <summary>
        /// Extracts the field label from the rule and maps known labels to a fixed name through a
        /// table built once. The second output is what ParseRule later looks up in the column list.
        /// </summary>
        public static void ParseFieldType(string rule, ref string fieldName, ref string typeName)
        {
            try
            {
                // The label is the text between the first о() and the first ReadStringAt114Len2()
                // occurrence. For example, with о() at index 3 and the other at 12, the slice
                // starts at 4 and has length 12 − 4 = 8.
                int index = rule.IndexOf(StringTable.о());
                int num2 = rule.IndexOf(StringTable.ReadStringAt114Len2());
                // If the second marker is missing, the index is −1 and the length goes negative.
                // Substring then throws, and both outputs keep their incoming values.
                fieldName = rule.Substring(index + 1, num2 - (index + 1)).Trim();
                if (fieldName.Contains(StringTable.ReadStringAt31696Len24()))
                {
                    // Every occurrence of this table string is removed before the lookup, so
                    // labels with and without it map to the same entry.
                    fieldName = fieldName.Replace(StringTable.ReadStringAt31696Len24(), "");
                }
                string str;
                if ((str = fieldName) != null)
                {
                    // The map lives in LookupTables and is built on the first call, then reused by
                    // every later call. Lookups use the default ordinal, case-sensitive comparer.
                    if (LookupTables.SenaryIndexMap == null)
                    {
                        Dictionary<string, int> dictionary = new Dictionary<string, int>(15) {
                            { StringTable.ReadStringAt5048Len54(), 0 },
                            { StringTable.ReadStringAt10534Len18(), 1 },
                            { StringTable.ReadStringAt10014Len22(), 2 },
                            { StringTable.ReadStringAt2764Len34(), 3 },
                            { StringTable.ReadStringAt17370Len24(), 4 },
                            { StringTable.ReadStringAt8458Len28(), 5 },
                            { StringTable.ReadStringAt88Len26(), 6 },
                            { StringTable.ReadStringAt7816Len20(), 7 },
                            { StringTable.ReadStringAt7354Len22(), 8 },
                            { StringTable.ReadStringAt1210Len44(), 9 },
                            { StringTable.ReadStringAt1272Len38(), 10 },
                            { StringTable.ReadStringAt45206Len30(), 11 },
                            { StringTable.ReadStringAt34404Len46(), 12 },
                            { StringTable.И(), 13 },
                            { StringTable.ReadStringAt33986Len34(), 14 }
                        };
                        LookupTables.SenaryIndexMap = dictionary;
                    }
                    int num3;
                    if (LookupTables.SenaryIndexMap.TryGetValue(str, out num3))
                    {
                        switch (num3)
                        {
                            case 0:
                            case 1:
                            case 2:
                                // Entries 0 to 2 share one result that depends on the static
                                // VersionMode, so set VersionMode before parsing rules.
                                if (VersionMode == 1)
                                {
                                    typeName = StringTable.ReadStringAt22870Len22();
                                    return;
                                }
                                typeName = StringTable.Ж();
                                return;

                            case 3:
                                typeName = StringTable.ReadStringAt5800Len22();
                                return;

                            case 4:
                                typeName = StringTable.β();
                                return;

                            case 5:
                                typeName = StringTable.ReadStringAt2556Len14();
                                return;

                            case 6:
                                typeName = StringTable.ReadStringAt8Len16();
                                return;

                            case 7:
                                typeName = StringTable.ReadStringAt14874Len12();
                                return;

                            case 8:
                                typeName = StringTable.ReadStringAt16220Len12();
                                return;

                            case 9:
                            case 10:
                                typeName = StringTable.ReadStringAt32936Len14();
                                return;

                            case 11:
                                typeName = StringTable.ReadStringAt7650Len34();
                                return;

                            case 12:
                            case 13:
                                typeName = StringTable.ReadStringAt16732Len18();
                                return;

                            case 14:
                                // Entry 14 is the only one that also rewrites fieldName, replacing
                                // it with Ҳ(), the same name FormatValue checks for size values.
                                fieldName = StringTable.Ҳ();
                                typeName = StringTable.ReadStringAt17282Len30();
                                return;
                        }
                    }
                }
                // A label with no entry is passed through, so ParseRule searches the columns with
                // the label text itself.
                typeName = fieldName;
            }
            catch (Exception exception)
            {
                // On failure nothing is assigned here. ParseRule then searches with its empty
                // starting string and finds no column unless one has an empty name.
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt32544Len40(), exception.Message);
            }
        }

        /// <summary>
        /// Uses the same slicing as ParseFieldType but with no removal or mapping. Any failure
        /// returns an empty string.
        /// </summary>
        public static string ExtractFieldName(string rule)
        {
            string str = string.Empty;
            try
            {
                int index = rule.IndexOf(StringTable.о());
                int num2 = rule.IndexOf(StringTable.ReadStringAt114Len2());
                str = rule.Substring(index + 1, num2 - (index + 1)).Trim();
            }
            catch (Exception exception)
            {
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt31144Len38(), exception.Message);
            }
            return str;
        }

        /// <summary>
        /// Splits one internal rule string into its parts through ref outputs. Outputs that are not
        /// reached keep the caller's values, which in ApplyExportRule are empty strings.
        /// </summary>
        private static void ParseRule(string rule, ref string joinOperator, ref string fieldName, ref string fieldType, ref string fieldValue, ref string operatorText, RemoteSiteModel.ColumnDefinitions columns)
        {
            try
            {
                int index = rule.IndexOf(StringTable.о());
                int num2 = rule.IndexOf(StringTable.ReadStringAt114Len2());
                char[] trimChars = new char[] { '#', ' ', '\'', '(', ')' };
                // The join token is everything before the first о(). If о() is at index 0 the join
                // is empty, which makes ApplyExportRule end the chain. If о() is missing,
                // Substring(0, −1) throws and no output is set.
                joinOperator = rule.Substring(0, index).Trim(trimChars);
                string str = string.Empty;
                string lowerInvariant = string.Empty;
                // The field label is resolved first because the column lookup needs its result.
                ParseFieldType(rule, ref str, ref lowerInvariant);
                // When no column matches, fieldName and fieldType stay empty. FormatValue then
                // applies no type rule and only HTML-encodes the value.
                RemoteSiteModel.ColumnDefinition column = FindColumn(columns, lowerInvariant);
                if (column != null)
                {
                    fieldName = column.GetInternalName();
                    fieldType = column.GetFieldTypeName();
                }
                // Everything after the first character of the ReadStringAt114Len2() match is the
                // operator-and-value part.
                string str2 = rule.Substring(num2 + 1).Trim();
                // The а() and б() operators have no value. They are kept exactly as written, with
                // their original casing, and fieldValue is not set.
                if (string.Equals(str2, StringTable.а(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(str2, StringTable.б(), StringComparison.InvariantCultureIgnoreCase))
                {
                    operatorText = str2;
                }
                else
                {
                    // The operator is the text before the first ж(). If ж() is missing, the
                    // position is −1, Substring throws, and operatorText and fieldValue stay
                    // empty.
                    int position = str2.IndexOf(StringTable.ж());
                    operatorText = str2.Substring(0, position);
                    // Only з() and и() are rewritten to their exact table casing. This matters
                    // because the builders compare operators ordinally.
                    if (string.Equals(operatorText, StringTable.з(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        operatorText = StringTable.з();
                    }
                    if (string.Equals(operatorText, StringTable.и(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        operatorText = StringTable.и();
                    }
                    int length = str2.Length - position;
                    // The value slice begins at ж() itself, and only '#', space, quote and
                    // parenthesis characters are trimmed from each end. For example, "'abc')"
                    // becomes "abc".
                    fieldValue = str2.Substring(position, length).TrimEnd(trimChars);
                    // This must run after the column lookup, because FormatValue chooses date,
                    // yes/no, user or size handling from the fieldType and fieldName set there.
                    fieldValue = FormatValue(fieldValue.TrimStart(trimChars), fieldType, fieldName);
                }
            }
            catch (Exception exception)
            {
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt29946Len34(), exception.Message);
            }
        }

        /// <summary>
        /// Computes midnight-based start and end dates from the local DateTime.Today.
        /// TimeOffsetMinutes is not applied here. Ranges that set only the end leave start at
        /// DateTime.MinValue.
        /// </summary>
        private static void GetDateRange(DateRangeEnum range, out DateTime start, out DateTime end)
        {
            DayOfWeek dayOfWeek;
            DateTime time;
            DateTime time2 = DateTime.MinValue;
            DateTime time3 = DateTime.MinValue;
            // Weeks start on Sunday here: the start is moved back by the weekday number, and the
            // end is today.
            if (range == DateRangeEnum.WithinThisWeek)
            {
                DateTime today = DateTime.Today;
                time3 = today.Date;
                dayOfWeek = time3.DayOfWeek;
                try
                {
                    switch (dayOfWeek)
                    {
                        case DayOfWeek.Sunday:
                            time2 = time3;
                            break;

                        case DayOfWeek.Monday:
                            time2 = time3.AddDays(-1.0);
                            break;

                        case DayOfWeek.Tuesday:
                            time2 = time3.AddDays(-2.0);
                            break;

                        case DayOfWeek.Wednesday:
                            time2 = time3.AddDays(-3.0);
                            break;

                        case DayOfWeek.Thursday:
                            time2 = time3.AddDays(-4.0);
                            break;

                        case DayOfWeek.Friday:
                            time2 = time3.AddDays(-5.0);
                            break;

                        case DayOfWeek.Saturday:
                            time2 = time3.AddDays(-6.0);
                            break;

                        // Runs only for a DayOfWeek value outside its seven members. Start then
                        // stays at MinValue.
                        default:
                            LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.Һ(), StringTable.һ());
                            break;
                    }
                }
                catch (Exception exception)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.Һ(), exception.Message);
                }
            }
            else if (range == DateRangeEnum.WithinThisMonth)
            {
                try
                {
                    time3 = DateTime.Today.Date;
                    // AddDays(1 − Day) lands on the first of the month. For example, on the 17th
                    // it adds −16.
                    time2 = time3.AddDays(1 - time3.Day);
                }
                catch (Exception exception2)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.Ә(), exception2.Message);
                }
            }
            else if (range == DateRangeEnum.WithinLastWeek)
            {
                DateTime time5 = DateTime.Today;
                time = time5.Date;
                dayOfWeek = time.DayOfWeek;
                try
                {
                    switch (dayOfWeek)
                    {
                        case DayOfWeek.Sunday:
                            // The end is the Saturday before the current Sunday-based week. For
                            // example, on a Wednesday it goes back 4 days, and on a Sunday back 1.
                            time3 = time.AddDays(-1.0);
                            break;

                        case DayOfWeek.Monday:
                            time3 = time.AddDays(-2.0);
                            break;

                        case DayOfWeek.Tuesday:
                            time3 = time.AddDays(-3.0);
                            break;

                        case DayOfWeek.Wednesday:
                            time3 = time.AddDays(-4.0);
                            break;

                        case DayOfWeek.Thursday:
                            time3 = time.AddDays(-5.0);
                            break;

                        case DayOfWeek.Friday:
                            time3 = time.AddDays(-6.0);
                            break;

                        case DayOfWeek.Saturday:
                            time3 = time.AddDays(-7.0);
                            break;
                    }
                    // The start is six days before that Saturday, so the range covers one full
                    // Sunday-to-Saturday week.
                    time2 = time3.AddDays(-6.0);
                }
                catch (Exception exception3)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ә(), exception3.Message);
                }
            }
            else if (range == DateRangeEnum.WithinLastMonth)
            {
                try
                {
                    time = DateTime.Today.Date;
                    // Subtracting the day number gives the last day of the previous month. The
                    // next line then moves back to the first of that month. For example, on the
                    // 5th, with a 30-day previous month, end is the 30th and start is the 1st.
                    time3 = time.AddDays(-time.Day);
                    time2 = time3.AddDays(1 - time3.Day);
                }
                catch (Exception exception4)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.Ө(), exception4.Message);
                }
            }
            else if (range == DateRangeEnum.ChangedOnToday)
            {
                try
                {
                    // Only the end is set; ApplyExportRule uses it for an Eq comparison on the
                    // day.
                    time3 = DateTime.Today.Date;
                }
                catch (Exception exception5)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ө(), exception5.Message);
                }
            }
            else if (range == DateRangeEnum.ChangedOnYesterday)
            {
                try
                {
                    time3 = DateTime.Today.Date.AddDays(-1.0);
                }
                catch (Exception exception6)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt39482Len26(), exception6.Message);
                }
            }
            else if (range == DateRangeEnum.LastOneWeek)
            {
                try
                {
                    time3 = DateTime.Today.Date;
                    // Going back 6 days gives a seven-day span that includes today. The two-week
                    // case goes back 13 days for fourteen days.
                    time2 = time3.AddDays(-6.0);
                }
                catch (Exception exception7)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt27958Len22(), exception7.Message);
                }
            }
            else if (range == DateRangeEnum.LastTwoWeek)
            {
                try
                {
                    time3 = DateTime.Today.Date;
                    time2 = time3.AddDays(-13.0);
                }
                catch (Exception exception8)
                {
                    LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ReadStringAt38094Len22(), exception8.Message);
                }
            }
            // Both outputs are always assigned, even after a logged failure, as required for out
            // parameters.
            start = time2;
            end = time3;
        }

        /// <summary>
        /// Builds the query from the rules in order, sharing one expression and one composite
        /// across them, so each rule sees the tree left by the one before.
        /// </summary>
        public static void ApplyRules(List<Pelvera.SPListX.Exporting.Model.ExportRules> rules, ref string query, RemoteSiteModel.ColumnDefinitions columns, ref bool skipped)
        {
            try
            {
                // The tree starts empty on every call, but query and skipped are not reset. If no
                // rule builds anything, the caller's query is returned unchanged.
                RuleExpression expression = null;
                CompositeRule composite = null;
                foreach (Pelvera.SPListX.Exporting.Model.ExportRules rule in rules)
                {
                    ApplyExportRule(rule, ref expression, ref composite, ref query, columns, ref skipped);
                }
            }
            catch (Exception exception)
            {
                // A null rules list or an exception in the loop is logged here. Rules processed
                // before the failure have already updated query.
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.ҹ(), exception.Message);
            }
        }

        /// <summary>
        /// Static and shared by every rule and caller. A positive value moves parsed dates earlier
        /// before their date part is taken.
        /// </summary>
        public static int TimeOffsetMinutes
        {
            get
            {
                return timeOffsetMinutes;
            }
            set
            {
                timeOffsetMinutes = value;
            }
        }

        /// <summary>
        /// Used by FormatValue to resolve user values. It must be set before rules with the Ұ()
        /// type are parsed, otherwise the resolve call throws and is logged.
        /// </summary>
        public static RemoteSiteModel.ListNode UserResolver
        {
            get
            {
                return currentWeb;
            }
            set
            {
                currentWeb = value;
            }
        }

        /// <summary>
        /// Read only by ParseFieldType, where the value 1 switches the type name returned for map
        /// entries 0 to 2.
        /// </summary>
        public static int VersionMode
        {
            get
            {
                return versionMode;
            }
            set
            {
                versionMode = value;
            }
        }

        /// <summary>
        /// Normalizes a parsed value by field type. Date, yes/no, user and size results are
        /// returned directly without HTML encoding; every other value, and any value after a caught
        /// exception, is HTML-encoded.
        /// </summary>
        private static string FormatValue(string value, string fieldType, string fieldName)
        {
            try
            {
                DateTime time;
                // Type names are compared ignoring case here, unlike the ordinal operator checks
                // in the builders.
                if (string.Equals(fieldType, StringTable.Ү(), StringComparison.InvariantCultureIgnoreCase))
                {
                    time = DateTime.MinValue;
                    if (DateTime.TryParse(value, out time))
                    {
                        // This is the same offset-then-date step as NormalizeValue. A value that
                        // fails to parse falls through to the size check and is then HTML-encoded.
                        return (value = time.AddMinutes(-TimeOffsetMinutes).Date.ToString(StringTable.Җ()));
                    }
                }
                else if (string.Equals(fieldType, StringTable.ү(), StringComparison.InvariantCultureIgnoreCase))
                {
                    return (value = NormalizeBooleanValue(value));
                }
                else if (string.Equals(fieldType, StringTable.Ұ(), StringComparison.InvariantCultureIgnoreCase))
                {
                    // If π() is present, only the text after its first occurrence is kept.
                    // Otherwise every ұ() is removed before resolving.
                    if (value.Contains(StringTable.π()))
                    {
                        value = value.Substring(value.IndexOf(StringTable.π()) + 1);
                    }
                    else if (value.Contains(StringTable.ұ()))
                    {
                        value = value.Replace(StringTable.ұ(), "");
                    }
                    // Passes ShortName as the query type. A resolver failure is caught below, and
                    // the stripped value is then HTML-encoded.
                    return (value = UserResolver.ResolveUserName(value, Pelvera.SharePoint.Remoting.RequestManagement.UserNameQueryType.ShortName));
                }
                // Size conversion needs both the Ҳ() field name and the ҳ() type. ParseFieldType's
                // entry 14 supplies Ҳ() only to its own output, so fieldName here comes from the
                // column's internal name.
                if (string.Equals(fieldName, StringTable.Ҳ(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(fieldType, StringTable.ҳ(), StringComparison.InvariantCultureIgnoreCase))
                {
                    return (value = ToKilobytes(value));
                }
            }
            catch (Exception exception)
            {
                LogProvider.GetErrorLogWriter().WriteToLog(StringTable.Ҹ(), StringTable.Я(), exception.Message);
            }
            return HttpUtility.HtmlEncode(value);
        }

        /// <summary>
        /// Maps twelve recognised spellings to one of two table values: indexes 0 to 7 map to Қ()
        /// and 8 to 11 map to ң(). Any other value is lowercased with the current culture.
        /// </summary>
        private static string NormalizeBooleanValue(string value)
        {
            string str;
            if ((str = value) != null)
            {
                // Built once on first use and stored in LookupTables for every later call. Keys
                // match with the default ordinal, case-sensitive comparer, so casing that is not
                // listed falls to the lowercase path.
                if (LookupTables.SeptenaryIndexMap == null)
                {
                    Dictionary<string, int> dictionary = new Dictionary<string, int>(12) {
                        { StringTable.џ(), 0 },
                        { StringTable.Ґ(), 1 },
                        { StringTable.ґ(), 2 },
                        { StringTable.Ғ(), 3 },
                        { StringTable.ғ(), 4 },
                        { StringTable.Җ(), 5 },
                        { StringTable.җ(), 6 },
                        { StringTable.Қ(), 7 },
                        { StringTable.қ(), 8 },
                        { StringTable.Ҝ(), 9 },
                        { StringTable.ҝ(), 10 },
                        { StringTable.Ң(), 11 }
                    };
                    LookupTables.SeptenaryIndexMap = dictionary;
                }
                int num;
                if (LookupTables.SeptenaryIndexMap.TryGetValue(str, out num))
                {
                    switch (num)
                    {
                        case 0:
                        case 1:
                        case 2:
                        case 3:
                        case 4:
                        case 5:
                        case 6:
                        case 7:
                            return StringTable.Қ();

                        case 8:
                        case 9:
                        case 10:
                        case 11:
                            return StringTable.ң();
                    }
                }
            }
            // A null value skips the lookup and then throws here. In FormatValue that exception is
            // caught and logged.
            return value.ToLower();
        }

        /// <summary>
        /// Returns the first column whose internal name or display name equals name, ignoring case.
        /// If nothing matches, it returns null.
        /// </summary>
        private static RemoteSiteModel.ColumnDefinition FindColumn(RemoteSiteModel.ColumnDefinitions columns, string name)
        {
            RemoteSiteModel.ColumnDefinition column = null;
            foreach (RemoteSiteModel.ColumnDefinition candidate in columns)
            {
                // Both names are checked on each column before moving on, so an earlier column
                // matched by display name wins over a later column matched by internal name.
                if (string.Equals(candidate.GetInternalName(), name, StringComparison.InvariantCultureIgnoreCase))
                {
                    return candidate;
                }
                if (string.Equals(candidate.GetDisplayName(), name, StringComparison.InvariantCultureIgnoreCase))
                {
                    return candidate;
                }
            }
            // null means no match; ParseRule then leaves fieldName and fieldType empty.
            return column;
        }
    }
}
