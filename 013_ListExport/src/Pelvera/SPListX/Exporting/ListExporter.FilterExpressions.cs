/*
 * Builds text filter expressions from a list of export rules, then fills date placeholders in them
 * for one target object at a time. Two builders walk the rules, match each rule's display name to
 * a column of currentList without regard to case, check the column's type with
 * IsMatchingFieldType, and append a condition to the rule's InternalRule. The joined rules are
 * stored in hv by the basic builder and in hw by the extended one. A missing or mismatched column
 * sets rulesValid to false, adds text to ib and eo, and writes to the error log. The PrepareFilter
 * overloads copy hw into hz, or hv into ia for folders, and replace each placeholder with a date
 * taken from the target's timestamps or from a row in fr, so the builder they read from must run
 * first.
 */
namespace Pelvera.SPListX.Exporting
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data;
    using System.Globalization;
    using System.Text;
    using Pelvera.SPListX.Exporting.Model;
    using Pelvera.SharePoint.Remoting.RequestManagement;

    public partial class ListExporter : g, IMetadataTracker, __na963f81adc3205f5338c655e.C0mct
    {
        /// <summary>
        /// Fills hv with every rule's InternalRule, each followed by b.ar.Π(), after adding a
        /// condition to each rule whose SubRules names a compatible column. The rules are changed
        /// in place: SubRules names, sometimes Value, and InternalRule are all rewritten. Any
        /// exception is caught and logged, and the method returns normally.
        /// </summary>
        private void BuildBasicFilterExpression(List<ExportRules> e)
        {
            // Both strings are cleared, so a basic build also throws away an earlier extended
            // expression in hw.
            this.hw = "";
            this.hv = "";
            // Counts rules whose display name matched no column; the first one starts a new
            // message in ib and later ones extend it.
            int missingCount = 0;
            string condition = string.Empty;
            string missingFields = string.Empty;
            MetadataSubRules subRules;
            // Every column whose name does not match sets this back to false, so after the inner
            // loop it is true only when the loop stopped at a column with a matching name.
            bool fieldFound = false;
            StringBuilder builder = new StringBuilder();
            // Used to strip leading parentheses from InternalRule before a condition is appended.
            char[] trimChars = new char[] { '(', ')' };
            // These two markers are compared with the whole, untrimmed InternalRule to decide how
            // the new condition is joined.
            string orRelation = b.ar.м();
            string andNotRelation = b.ar.Ϋ();
            try
            {
                // Starts true for the run; only the failure paths below change it, and they only
                // set it to false.
                this.rulesValid = true;
                foreach (ExportRules rules in e)
                {
                    // A rule without SubRules gets no condition, but its InternalRule is still
                    // appended to the output below.
                    if (rules.SubRules != null)
                    {
                        // Every occurrence of the b.ar.н() text is removed and the result is
                        // trimmed. It is written back to the rule, so the compare and every
                        // message use the cleaned name.
                        rules.SubRules.DisplayName = rules.SubRules.DisplayName.Replace(b.ar.н(), string.Empty).Trim();
                        // The fields are enumerated as a plain IEnumerable and each item is cast
                        // to RemoteListField; an item of another type throws InvalidCastException,
                        // which the outer handler logs.
                        foreach (RemoteSiteModel.RemoteListField column in (IEnumerable)this.currentList.GetListFields())
                        {
                            // The comparison uses the invariant culture and ignores case, so
                            // "Title" and "title" match. The first column that matches ends the
                            // loop, whether or not its type fits.
                            if (!string.Equals(column.GetDisplayName(), rules.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                fieldFound = false;
                                continue;
                            }
                            fieldFound = true;
                            // If the types fit, a condition is built and the loop breaks;
                            // otherwise control falls through to the type-mismatch handling after
                            // this block.
                            if (this.IsMatchingFieldType(column.GetFieldTypeName(), rules.SubRules.Type))
                            {
                                string relation;
                                string originalRule;
                                string[] choices;
                                subRules = rules.SubRules;
                                // The column's own names replace the rule's, so the condition uses
                                // the column's internal name and the list's casing of the display
                                // name.
                                subRules.DisplayName = column.GetDisplayName();
                                subRules.InternalName = column.GetInternalName();
                                relation = subRules.Relation;
                                // Keeps InternalRule as it was before trimming, for the
                                // comparisons with orRelation and andNotRelation.
                                originalRule = rules.InternalRule;
                                // Removes any leading run of '(' and ')' characters; for example
                                // "()(x" becomes "x".
                                rules.InternalRule = rules.InternalRule.TrimStart(trimChars);
                                // When the whole rule is only the or marker, that marker is added
                                // to the relation, which every branch below starts its
                                // condition with.
                                if (string.Equals(originalRule, orRelation))
                                {
                                    relation = relation + orRelation;
                                }
                                // For these two operators no value goes into the condition, only
                                // relation, the column's internal name and the operator itself.
                                if ((subRules.Operator == b.ar.о()) || (subRules.Operator == b.ar.п()))
                                {
                                    condition = relation + b.ar.р() + rules.SubRules.InternalName + b.ar.с() + rules.SubRules.Operator;
                                }
                                else if (subRules.Operator == b.ar.т())
                                {
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.у() + TextUtilities.FilterQuoter.Quotes(subRules.Value + b.ar.ф());
                                }
                                else if (subRules.Operator == b.ar.ч())
                                {
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.у() + TextUtilities.FilterQuoter.Quotes(b.ar.ф() + subRules.Value);
                                }
                                else if (subRules.Operator == b.ar.ц())
                                {
                                    // For the listed types, Value is split at ';' and one
                                    // condition per non-empty part is concatenated, each ending
                                    // with b.ar.ш(). For example "A;;B" yields two conditions, for
                                    // A and for B, because the empty middle part is skipped.
                                    if ((subRules.Type == b.ar.Ќ()) || (subRules.Type == b.ar.Ў()) || (subRules.Type == b.ar.Љ()) || (subRules.Type == b.ar.Њ()) || (subRules.Type == b.ar.Ћ()) || (subRules.Type == b.ar.Ј()) || (subRules.Type == b.ar.bal()) || (subRules.Type == b.ar.г()))
                                    {
                                        choices = subRules.Value.Split(new char[] { ';' });
                                        condition = string.Empty;
                                        if (choices.Length > 0)
                                        {
                                            foreach (string choice in choices)
                                            {
                                                if (!string.IsNullOrEmpty(choice))
                                                {
                                                    condition = condition + relation + b.ar.р() + subRules.InternalName + b.ar.у() + TextUtilities.FilterQuoter.Quotes(b.ar.ф() + choice + b.ar.ф()) + b.ar.ш();
                                                }
                                            }
                                        }
                                        // Removes any trailing run of the characters 'a', 'n', 'd'
                                        // and space from the concatenation. If Value held no
                                        // non-empty part, condition stays empty.
                                        condition = condition.TrimEnd(new char[] { 'a', 'n', 'd', ' ' });
                                    }
                                    else
                                    {
                                        // Other types with this operator quote the whole Value
                                        // with the ф text on both sides.
                                        condition = relation + b.ar.р() + subRules.InternalName + b.ar.у() + TextUtilities.FilterQuoter.Quotes(b.ar.ф() + subRules.Value + b.ar.ф());
                                    }
                                }
                                else if (subRules.Operator == b.ar.щ())
                                {
                                    // Uses ъ in place of р and wraps Value in ы and ь; the
                                    // extended builder adds a second clause here.
                                    condition = relation + b.ar.ъ() + subRules.InternalName + b.ar.у() + TextUtilities.FilterQuoter.Quotes(b.ar.ы() + subRules.Value + b.ar.ь());
                                }
                                else if (subRules.Type == b.ar.Έ())
                                {
                                    DateTime date = DateTime.MinValue;
                                    // If parsing fails, TryParse leaves date at DateTime.MinValue,
                                    // so the condition is built with that date. The date is
                                    // written in the invariant culture.
                                    DateTime.TryParse(subRules.Value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out date);
                                    // date.Date drops the time of day, and the invariant culture's
                                    // default format gives month/day/year followed by 00:00:00.
                                    // Operator and date are joined with я and closed with Щ.
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.с() + subRules.Operator + b.ar.я() + date.Date.ToString(CultureInfo.InvariantCulture) + b.ar.Щ();
                                }
                                else if ((subRules.Type == b.ar.Ή()) || (subRules.Type == b.ar.Є()))
                                {
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.с() + subRules.Operator + b.ar.Π() + subRules.Value;
                                }
                                else if ((subRules.DisplayName.ToLower() == b.ar.ё()) && (subRules.Type == b.ar.vn()))
                                {
                                    // LastIndexOf returns -1 when there is no dot and 0 when the
                                    // only dot comes first; both count as no dot. For example ".x"
                                    // and "x" get the ђ suffix, and "a.b" (index 1) does not.
                                    int dotIndex = subRules.Value.LastIndexOf('.');
                                    if (dotIndex <= 0)
                                    {
                                        // The suffix is written into the rule's Value, so it stays
                                        // there if the same rule object is built again.
                                        subRules.Value = subRules.Value + b.ar.ђ();
                                    }
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.с() + subRules.Operator + b.ar.Π() + TextUtilities.FilterQuoter.Quotes(subRules.Value);
                                }
                                else
                                {
                                    // The default case: operator, separator, and the quoted Value.
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.с() + subRules.Operator + b.ar.Π() + TextUtilities.FilterQuoter.Quotes(subRules.Value);
                                }
                                // If InternalRule already contains the same condition text,
                                // nothing is appended, so building the same rule list again does
                                // not repeat a condition.
                                if (!rules.InternalRule.Contains(condition))
                                {
                                    // When the untrimmed rule was exactly andNotRelation, that
                                    // marker is appended again after the condition.
                                    if (string.Equals(originalRule, andNotRelation))
                                    {
                                        rules.InternalRule = rules.InternalRule + condition + andNotRelation;
                                    }
                                    else
                                    {
                                        rules.InternalRule = rules.InternalRule + condition;
                                    }
                                }
                                break;
                            }
                            // Reached when a column's name matched but IsMatchingFieldType
                            // rejected its type. fieldFound stays true, so the rule is not counted
                            // as missing; the message is appended to ib and logged.
                            this.rulesValid = false;
                            this.ib = this.ib + b.ar.ѓ() + rules.SubRules.DisplayName + b.ar.є();
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ѕ(), b.ar.ѓ() + rules.SubRules.DisplayName + b.ar.є());
                            break;
                        }
                        // No column name matched this rule's display name.
                        if (!fieldFound)
                        {
                            this.rulesValid = false;
                            missingCount++;
                            // The first missing column rebuilds ib from scratch, which drops any
                            // type-mismatch text added to ib earlier in the run. Later ones join
                            // names with њ: missing A, then B, gives missingFields "A", then "A" +
                            // њ + "B", and ib is rebuilt each time.
                            if (missingCount == 1)
                            {
                                missingFields = rules.SubRules.DisplayName;
                                this.ib = b.ar.і() + missingFields + b.ar.ї();
                                // eo names the list given by currentList. It is the same text for the
                                // first missing column and for later ones.
                                this.eo = b.ar.ј() + this.currentList.GetFullUrl() + b.ar.љ();
                            }
                            else
                            {
                                missingFields = missingFields + b.ar.њ() + rules.SubRules.DisplayName;
                                this.ib = b.ar.і() + missingFields + b.ar.ї();
                                this.eo = b.ar.ј() + this.currentList.GetFullUrl() + b.ar.љ();
                            }
                            // The whole of ib is logged each time, so with two missing columns the
                            // first name appears in two log entries.
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ѕ(), this.ib);
                        }
                    }
                    // Every rule contributes, matched or not. For an unmatched rule its
                    // InternalRule is unchanged and still carries its leading parentheses.
                    builder.Append(rules.InternalRule + b.ar.Π());
                    // hv is rebuilt and trimmed after each rule, so if an exception stops the
                    // loop, hv holds the rules processed up to that point.
                    this.hv = builder.ToString().Trim();
                }
            }
            catch (Exception exception)
            {
                // Only the message is logged and the method returns normally; rulesValid stays
                // true unless a failure path set it false earlier.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ѕ(), exception.Message);
            }
        }

        /// <summary>
        /// Fills hw with the same kind of joined output as the basic builder, using the same name
        /// matching, type checks and error handling. It differs in these ways: hv is left alone, г
        /// is not among the types split at ';', the щ branch adds a second clause, and there are
        /// extra branches for type Ј (user-name lookup) and type vo (approval status).
        /// </summary>
        private void BuildExtendedFilterExpression(List<ExportRules> e)
        {
            // Only hw is cleared, so an earlier basic result in hv survives.
            this.hw = "";
            int missingCount = 0;
            string missingFields = string.Empty;
            MetadataSubRules subRules;
            bool fieldFound = false;
            string condition = string.Empty;
            StringBuilder builder = new StringBuilder();
            char[] trimChars = new char[] { '(', ')' };
            string orRelation = b.ar.м();
            string andNotRelation = b.ar.Ϋ();
            try
            {
                this.rulesValid = true;
                foreach (ExportRules rules in e)
                {
                    if (rules.SubRules != null)
                    {
                        rules.SubRules.DisplayName = rules.SubRules.DisplayName.Replace(b.ar.н(), string.Empty).Trim();
                        foreach (RemoteSiteModel.RemoteListField column in (IEnumerable)this.currentList.GetListFields())
                        {
                            if (!string.Equals(column.GetDisplayName(), rules.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                fieldFound = false;
                                continue;
                            }
                            fieldFound = true;
                            if (this.IsMatchingFieldType(column.GetFieldTypeName(), rules.SubRules.Type))
                            {
                                string relation;
                                string originalRule;
                                subRules = rules.SubRules;
                                subRules.DisplayName = column.GetDisplayName();
                                subRules.InternalName = column.GetInternalName();
                                relation = subRules.Relation;
                                originalRule = rules.InternalRule;
                                rules.InternalRule = rules.InternalRule.TrimStart(trimChars);
                                // As in the basic builder, a whole rule equal to the or marker
                                // adds that marker to the relation used by every branch.
                                if (string.Equals(originalRule, orRelation))
                                {
                                    relation = relation + orRelation;
                                }
                                if ((subRules.Operator == b.ar.о()) || (subRules.Operator == b.ar.п()))
                                {
                                    condition = relation + b.ar.р() + rules.SubRules.InternalName + b.ar.с() + rules.SubRules.Operator;
                                }
                                else if (subRules.Operator == b.ar.т())
                                {
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.у() + TextUtilities.FilterQuoter.Quotes(subRules.Value + b.ar.ф());
                                }
                                else if (subRules.Operator == b.ar.ч())
                                {
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.у() + TextUtilities.FilterQuoter.Quotes(b.ar.ф() + subRules.Value);
                                }
                                else if (subRules.Operator == b.ar.ц())
                                {
                                    // Unlike the basic builder, this list leaves out г, so a г
                                    // rule with this operator takes the else branch and its whole
                                    // Value is quoted as a single value.
                                    if ((subRules.Type == b.ar.Ќ()) || (subRules.Type == b.ar.Ў()) || (subRules.Type == b.ar.Љ()) || (subRules.Type == b.ar.Њ()) || (subRules.Type == b.ar.Ћ()) || (subRules.Type == b.ar.Ј()) || (subRules.Type == b.ar.bal()))
                                    {
                                        string[] choices = subRules.Value.Split(new char[] { ';' });
                                        condition = string.Empty;
                                        if (choices.Length > 0)
                                        {
                                            foreach (string choice in choices)
                                            {
                                                if (!string.IsNullOrEmpty(choice))
                                                {
                                                    condition = condition + relation + b.ar.р() + subRules.InternalName + b.ar.у() + TextUtilities.FilterQuoter.Quotes(b.ar.ф() + choice + b.ar.ф()) + b.ar.ш();
                                                }
                                            }
                                        }
                                        // Strips any trailing run of 'a', 'n', 'd' and space
                                        // characters; an empty or all-separator Value leaves
                                        // condition empty.
                                        condition = condition.TrimEnd(new char[] { 'a', 'n', 'd', ' ' });
                                    }
                                    else
                                    {
                                        condition = relation + b.ar.р() + subRules.InternalName + b.ar.у() + TextUtilities.FilterQuoter.Quotes(b.ar.ф() + subRules.Value + b.ar.ф());
                                    }
                                }
                                else if (subRules.Operator == b.ar.щ())
                                {
                                    // After the ъ clause, a second clause follows: э, the internal
                                    // name, ю, and the quoted Value unchanged. The condition ends
                                    // with the Ϋ text, the same text as andNotRelation.
                                    condition = relation + b.ar.ъ() + subRules.InternalName + b.ar.у() + TextUtilities.FilterQuoter.Quotes(b.ar.ы() + subRules.Value + b.ar.ь()) + b.ar.э() + subRules.InternalName + b.ar.ю() + TextUtilities.FilterQuoter.Quotes(subRules.Value) + b.ar.Ϋ();
                                }
                                else if (subRules.Type == b.ar.Έ())
                                {
                                    DateTime date = DateTime.MinValue;
                                    // If parsing fails, date stays at DateTime.MinValue and the
                                    // condition is built with that date.
                                    DateTime.TryParse(subRules.Value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out date);
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.с() + subRules.Operator + b.ar.я() + date.Date.ToString(CultureInfo.InvariantCulture) + b.ar.Щ();
                                }
                                else if ((subRules.Type == b.ar.Ή()) || (subRules.Type == b.ar.Є()))
                                {
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.с() + subRules.Operator + b.ar.Π() + subRules.Value;
                                }
                                else if (subRules.Type == b.ar.Ј())
                                {
                                    // Everything before the first μ is dropped. The substring
                                    // starts one character after the position where μ begins.
                                    if (subRules.Value.Contains(b.ar.μ()))
                                    {
                                        subRules.Value = subRules.Value.Substring(subRules.Value.IndexOf(b.ar.μ()) + 1);
                                    }
                                    // currentWeb resolves the value as a login name before it is
                                    // quoted. The lookup's result goes into the filter, not the
                                    // user's text.
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.с() + subRules.Operator + b.ar.Π() + TextUtilities.FilterQuoter.Quotes(currentWeb.ResolveUserName(subRules.Value, UserNameQueryType.LoginName));
                                }
                                else if (subRules.Type == b.ar.vo())
                                {
                                    // MapApprovalStatus reduces Value to one of two fixed texts,
                                    // or to an empty string when nothing matches, so an
                                    // unrecognised status is quoted as empty.
                                    string approvalStatus = this.MapApprovalStatus(subRules.Value);
                                    // This branch uses relation, so the or marker is added here
                                    // as in the other branches.
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.с() + subRules.Operator + b.ar.Π() + TextUtilities.FilterQuoter.Quotes(approvalStatus);
                                }
                                else if ((subRules.DisplayName.ToLower() == b.ar.ё()) && (subRules.Type == b.ar.vn()))
                                {
                                    // Same dot rule as the basic builder: no dot, or a dot only in
                                    // the first position, gets the ђ suffix.
                                    int dotIndex = subRules.Value.LastIndexOf('.');
                                    if (dotIndex <= 0)
                                    {
                                        subRules.Value = subRules.Value + b.ar.ђ();
                                    }
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.с() + subRules.Operator + b.ar.Π() + TextUtilities.FilterQuoter.Quotes(subRules.Value);
                                }
                                else
                                {
                                    condition = relation + b.ar.р() + subRules.InternalName + b.ar.с() + subRules.Operator + b.ar.Π() + TextUtilities.FilterQuoter.Quotes(subRules.Value);
                                }
                                // Skips a condition that InternalRule already contains, so
                                // building again does not duplicate it.
                                if (!rules.InternalRule.Contains(condition))
                                {
                                    if (string.Equals(originalRule, andNotRelation))
                                    {
                                        rules.InternalRule = rules.InternalRule + condition + andNotRelation;
                                    }
                                    else
                                    {
                                        rules.InternalRule = rules.InternalRule + condition;
                                    }
                                }
                                break;
                            }
                            // Type mismatch on a column whose name matched: the rule is rejected,
                            // reported in ib and logged, but not counted as missing.
                            this.rulesValid = false;
                            this.ib = this.ib + b.ar.ѓ() + rules.SubRules.DisplayName + b.ar.є();
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ѕ(), b.ar.ѓ() + rules.SubRules.DisplayName + b.ar.є());
                            break;
                        }
                        if (!fieldFound)
                        {
                            // The missing-column handling is identical to the basic builder; ib is
                            // rebuilt from the growing missingFields list.
                            this.rulesValid = false;
                            missingCount++;
                            if (missingCount == 1)
                            {
                                missingFields = rules.SubRules.DisplayName;
                                this.ib = b.ar.і() + missingFields + b.ar.ї();
                                this.eo = b.ar.ј() + this.currentList.GetFullUrl() + b.ar.љ();
                            }
                            else
                            {
                                missingFields = missingFields + b.ar.њ() + rules.SubRules.DisplayName;
                                this.ib = b.ar.і() + missingFields + b.ar.ї();
                                this.eo = b.ar.ј() + this.currentList.GetFullUrl() + b.ar.љ();
                            }
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ѕ(), this.ib);
                        }
                    }
                    // Every rule's InternalRule is appended followed by Π, whether a condition was
                    // added or not.
                    builder.Append(rules.InternalRule + b.ar.Π());
                    // hw is updated after each rule, so it holds the partial result if a later
                    // rule throws.
                    this.hw = builder.ToString().Trim();
                }
            }
            catch (Exception exception)
            {
                // Exceptions are logged and swallowed; hw keeps whatever it held when the
                // exception was raised.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ѕ(), exception.Message);
            }
        }

        /// <summary>
        /// Lower-cases e with the current culture and compares it with fixed texts. з, и and й
        /// return и; к, л and Ѕ return л; any other value returns an empty string.
        /// </summary>
        private string MapApprovalStatus(string e)
        {
            string status = string.Empty;
            string value = e.ToLower();
            if (value == null)
            {
                return status;
            }
            // The first group is tested first, and any value in it returns и straight away.
            if (!(value == b.ar.з()) && !(value == b.ar.и()) && !(value == b.ar.й()))
            {
                if ((value == b.ar.к()) || (value == b.ar.л()) || (value == b.ar.Ѕ()))
                {
                    status = b.ar.л();
                }
                return status;
            }
            return b.ar.и();
        }

        /// <summary>
        /// Reports whether a column type e can take a rule of type h; comparisons are ordinal and
        /// case-sensitive. A null rule type, or any type not listed, matches every column. Within a
        /// group the types are interchangeable: a Љ rule fits a Ћ column. The test is one-way: a
        /// rule of type Ή fits a column of type д, but a rule of type д falls to the final else and
        /// fits any column.
        /// </summary>
        private bool IsMatchingFieldType(string e, string h)
        {
            bool isMatch = false;
            try
            {
                string ruleType = h;
                if (ruleType == null)
                {
                    return true;
                }
                if ((ruleType == b.ar.Љ()) || (ruleType == b.ar.Ћ()))
                {
                    isMatch = (e == b.ar.Љ()) || (e == b.ar.Ћ());
                }
                else if ((ruleType == b.ar.Ќ()) || (ruleType == b.ar.Ў()))
                {
                    isMatch = (e == b.ar.Ќ()) || (e == b.ar.Ў());
                }
                else if (ruleType == b.ar.Έ())
                {
                    isMatch = e == b.ar.Έ();
                }
                else if ((ruleType == b.ar.Ή()) || (ruleType == b.ar.Є()))
                {
                    // The column side of this group also accepts д, which is never accepted as a
                    // rule type here.
                    isMatch = (e == b.ar.Ή()) || (e == b.ar.Є()) || (e == b.ar.д());
                }
                else if ((ruleType == b.ar.Ј()) || (ruleType == b.ar.г()))
                {
                    isMatch = (e == b.ar.Ј()) || (e == b.ar.г());
                }
                else if (ruleType == b.ar.vn())
                {
                    // A vn rule also fits a column of type е.
                    isMatch = (e == b.ar.vn()) || (e == b.ar.е());
                }
                else if (ruleType == b.ar.vo())
                {
                    isMatch = e == b.ar.vo();
                }
                else
                {
                    isMatch = true;
                }
            }
            catch (Exception exception)
            {
                // On any exception the columns are treated as incompatible, so the caller reports
                // a type mismatch.
                isMatch = false;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ж(), exception.Message);
            }
            return isMatch;
        }

        /// <summary>
        /// Releases the previous query object and clears the cached rows before a new export.
        /// Without this, rows from an earlier run would stay in RuleConditionTable.
        /// </summary>
        private void PrepareFilter()
        {
            // Delete runs before the field is set to null, so a second call finds null and skips
            // this step.
            if (this.qFzLeZ != null)
            {
                this.qFzLeZ.Delete();
                this.qFzLeZ = null;
            }
            if (this.RuleConditionTable != null)
            {
                this.RuleConditionTable.Rows.Clear();
            }
        }

        /// <summary>
        /// Copies hw into hz, then replaces each date placeholder with a value from the last run.
        /// hasDatePlaceholders is set whenever any placeholder is found, which marks the export as incremental.
        /// </summary>
        private void PrepareFilter(RemoteSiteModel.DocumentRecord e)
        {
            // Before the try, the flag is reset, qFzLeZ is released and cached rows are cleared,
            // the same as in the overload without arguments.
            try
            {
                // Cleared first so a flag left true by an earlier target does not carry over.
                this.hasDatePlaceholders = false;
                if (this.qFzLeZ != null)
                {
                    this.qFzLeZ.Delete();
                    this.qFzLeZ = null;
                }
                if (this.RuleConditionTable != null)
                {
                    this.RuleConditionTable.Rows.Clear();
                }
                // hz is rebuilt from hw on every call, so placeholders filled for one document do
                // not remain for the next.
                this.hz = this.hw.ToString();
                // The Ц placeholder becomes bak, the modified time plus one second formatted with
                // Ш, then Щ. For example a modified time of 10:00:00 is written as 10:00:01; a
                // target that does not exist gets DateTime.MinValue.
                if (this.hz.Contains(b.ar.Ц()))
                {
                    DateTime lastRun;
                    this.hasDatePlaceholders = true;
                    if (e.ObjectExists())
                    {
                        lastRun = e.GetTimeModified().AddSeconds(1.0);
                    }
                    else
                    {
                        lastRun = DateTime.MinValue;
                    }
                    // Replace swaps every occurrence, so several Ц placeholders all receive the
                    // same time.
                    this.hz = this.hz.Replace(b.ar.Ц(), b.ar.bak() + lastRun.ToString(b.ar.Ш()) + b.ar.Щ());
                }
                if (this.hz.Contains(b.ar.Ъ()))
                {
                    DataRow[] rows = null;
                    string dateText;
                    this.hasDatePlaceholders = true;
                    // ResetStatus runs before ObjectExists only in this branch, not in the other
                    // three.
                    e.ResetStatus();
                    if (e.ObjectExists())
                    {
                        // DataTable.Select picks the rows of fr that match Ы plus the quoted full
                        // URL. Exactly one row must match, and the second column of that row is
                        // used as text.
                        rows = this.fr.Select(b.ar.Ы() + TextUtilities.FilterQuoter.Quotes(e.GetFullUrl()));
                        if ((rows != null) && (rows.Length == 1))
                        {
                            object[] itemArray = rows[0].ItemArray;
                            dateText = itemArray[1].ToString();
                        }
                        else
                        {
                            // With zero or several matching rows, DateTime.MinValue is written
                            // with the current culture's default format, not with the Ш format
                            // used in the time-based branches.
                            dateText = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        dateText = DateTime.MinValue.ToString();
                    }
                    this.hz = this.hz.Replace(b.ar.Ъ(), b.ar.bak() + dateText + b.ar.Щ());
                }
                if (this.hz.Contains(b.ar.Ь()))
                {
                    DateTime lastRun;
                    this.hasDatePlaceholders = true;
                    if (e.ObjectExists())
                    {
                        // The Ь placeholder uses the creation time plus one second, or
                        // DateTime.MinValue when the target does not exist.
                        lastRun = e.GetTimeCreated().AddSeconds(1.0);
                    }
                    else
                    {
                        lastRun = DateTime.MinValue;
                    }
                    // In this overload the created-time value is preceded by б; the item and
                    // folder overloads use Э.
                    this.hz = this.hz.Replace(b.ar.Ь(), b.ar.б() + lastRun.ToString(b.ar.Ш()) + b.ar.Щ());
                }
                if (this.hz.Contains(b.ar.Ю()))
                {
                    DataRow[] rows = null;
                    string dateText;
                    this.hasDatePlaceholders = true;
                    if (e.ObjectExists())
                    {
                        // Same lookup in fr as for Ъ, but without the ResetStatus call.
                        rows = this.fr.Select(b.ar.Ы() + TextUtilities.FilterQuoter.Quotes(e.GetFullUrl()));
                        if ((rows != null) && (rows.Length == 1))
                        {
                            object[] itemArray = rows[0].ItemArray;
                            dateText = itemArray[1].ToString();
                        }
                        else
                        {
                            dateText = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        dateText = DateTime.MinValue.ToString();
                    }
                    // The stored text from fr replaces Ю unchanged, between Э and Щ.
                    this.hz = this.hz.Replace(b.ar.Ю(), b.ar.Э() + dateText + b.ar.Щ());
                }
            }
            catch (Exception exception)
            {
                // Logged and swallowed; hz keeps any replacements made before the failure, and the
                // flag keeps its current value.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.в(), exception.Message);
            }
        }

        /// <summary>
        /// Same steps as the document overload, including reading from hw into hz. The created-time
        /// placeholder is preceded by Э instead of б, and a different text is logged on failure.
        /// </summary>
        private void PrepareFilter(RemoteSiteModel.ExportItem e)
        {
            try
            {
                this.hasDatePlaceholders = false;
                if (this.qFzLeZ != null)
                {
                    this.qFzLeZ.Delete();
                    this.qFzLeZ = null;
                }
                if (this.RuleConditionTable != null)
                {
                    this.RuleConditionTable.Rows.Clear();
                }
                // Rebuilt from hw on each call, so every item starts from the placeholders and not
                // from an earlier item's dates.
                this.hz = this.hw.ToString();
                if (this.hz.Contains(b.ar.Ц()))
                {
                    DateTime lastRun;
                    this.hasDatePlaceholders = true;
                    if (e.ObjectExists())
                    {
                        lastRun = e.GetTimeModified().AddSeconds(1.0);
                    }
                    else
                    {
                        lastRun = DateTime.MinValue;
                    }
                    this.hz = this.hz.Replace(b.ar.Ц(), b.ar.bak() + lastRun.ToString(b.ar.Ш()) + b.ar.Щ());
                }
                if (this.hz.Contains(b.ar.Ъ()))
                {
                    DataRow[] rows = null;
                    string dateText;
                    this.hasDatePlaceholders = true;
                    // As in the document overload, ResetStatus runs only before the Ъ lookup.
                    e.ResetStatus();
                    if (e.ObjectExists())
                    {
                        // Needs exactly one row in fr for the item's full URL; otherwise
                        // DateTime.MinValue in the current culture's format is used.
                        rows = this.fr.Select(b.ar.Ы() + TextUtilities.FilterQuoter.Quotes(e.GetFullUrl()));
                        if ((rows != null) && (rows.Length == 1))
                        {
                            object[] itemArray = rows[0].ItemArray;
                            dateText = itemArray[1].ToString();
                        }
                        else
                        {
                            dateText = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        dateText = DateTime.MinValue.ToString();
                    }
                    this.hz = this.hz.Replace(b.ar.Ъ(), b.ar.bak() + dateText + b.ar.Щ());
                }
                if (this.hz.Contains(b.ar.Ь()))
                {
                    DateTime lastRun;
                    this.hasDatePlaceholders = true;
                    if (e.ObjectExists())
                    {
                        // GetTimeCreated plus one second; for example 09:30:59 becomes 09:31:00.
                        lastRun = e.GetTimeCreated().AddSeconds(1.0);
                    }
                    else
                    {
                        lastRun = DateTime.MinValue;
                    }
                    this.hz = this.hz.Replace(b.ar.Ь(), b.ar.Э() + lastRun.ToString(b.ar.Ш()) + b.ar.Щ());
                }
                if (this.hz.Contains(b.ar.Ю()))
                {
                    DataRow[] rows = null;
                    string dateText;
                    this.hasDatePlaceholders = true;
                    if (e.ObjectExists())
                    {
                        // The Ю lookup reads the same row and column as the Ъ lookup, but the text
                        // is preceded by Э.
                        rows = this.fr.Select(b.ar.Ы() + TextUtilities.FilterQuoter.Quotes(e.GetFullUrl()));
                        if ((rows != null) && (rows.Length == 1))
                        {
                            object[] itemArray = rows[0].ItemArray;
                            dateText = itemArray[1].ToString();
                        }
                        else
                        {
                            dateText = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        dateText = DateTime.MinValue.ToString();
                    }
                    this.hz = this.hz.Replace(b.ar.Ю(), b.ar.Э() + dateText + b.ar.Щ());
                }
            }
            catch (Exception exception)
            {
                // Failures are logged and swallowed; hz may be left partly filled.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.а(), exception.Message);
            }
        }

        /// <summary>
        /// Folder version: reads hv, the basic builder's output, and writes ia, so it depends on
        /// BuildBasicFilterExpression having run. The placeholder steps match the item overload,
        /// including Э before the created-time value.
        /// </summary>
        private void PrepareFilter(RemoteSiteModel.LibraryFolder e)
        {
            try
            {
                this.hasDatePlaceholders = false;
                if (this.qFzLeZ != null)
                {
                    this.qFzLeZ.Delete();
                    this.qFzLeZ = null;
                }
                if (this.RuleConditionTable != null)
                {
                    this.RuleConditionTable.Rows.Clear();
                }
                // ia is rebuilt from hv on every call, so each folder starts from the unfilled
                // expression.
                this.ia = this.hv.ToString();
                if (this.ia.Contains(b.ar.Ц()))
                {
                    DateTime lastRun;
                    this.hasDatePlaceholders = true;
                    if (e.ObjectExists())
                    {
                        // Modified time plus one second; a folder that does not exist gets
                        // DateTime.MinValue.
                        lastRun = e.GetTimeModified().AddSeconds(1.0);
                    }
                    else
                    {
                        lastRun = DateTime.MinValue;
                    }
                    this.ia = this.ia.Replace(b.ar.Ц(), b.ar.bak() + lastRun.ToString(b.ar.Ш()) + b.ar.Щ());
                }
                if (this.ia.Contains(b.ar.Ъ()))
                {
                    DataRow[] rows = null;
                    string dateText;
                    this.hasDatePlaceholders = true;
                    // ResetStatus runs before the existence check only in this branch.
                    e.ResetStatus();
                    if (e.ObjectExists())
                    {
                        // Exactly one matching row in fr is needed; otherwise the current
                        // culture's text for DateTime.MinValue is used.
                        rows = this.fr.Select(b.ar.Ы() + TextUtilities.FilterQuoter.Quotes(e.GetFullUrl()));
                        if ((rows != null) && (rows.Length == 1))
                        {
                            object[] itemArray = rows[0].ItemArray;
                            dateText = itemArray[1].ToString();
                        }
                        else
                        {
                            dateText = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        dateText = DateTime.MinValue.ToString();
                    }
                    this.ia = this.ia.Replace(b.ar.Ъ(), b.ar.bak() + dateText + b.ar.Щ());
                }
                if (this.ia.Contains(b.ar.Ь()))
                {
                    DateTime lastRun;
                    this.hasDatePlaceholders = true;
                    if (e.ObjectExists())
                    {
                        lastRun = e.GetTimeCreated().AddSeconds(1.0);
                    }
                    else
                    {
                        lastRun = DateTime.MinValue;
                    }
                    // Here the created-time value is preceded by Э, as in the item overload.
                    this.ia = this.ia.Replace(b.ar.Ь(), b.ar.Э() + lastRun.ToString(b.ar.Ш()) + b.ar.Щ());
                }
                if (this.ia.Contains(b.ar.Ю()))
                {
                    DataRow[] rows = null;
                    string dateText;
                    this.hasDatePlaceholders = true;
                    if (e.ObjectExists())
                    {
                        // Same fr lookup as the Ъ branch, without ResetStatus.
                        rows = this.fr.Select(b.ar.Ы() + TextUtilities.FilterQuoter.Quotes(e.GetFullUrl()));
                        if ((rows != null) && (rows.Length == 1))
                        {
                            object[] itemArray = rows[0].ItemArray;
                            dateText = itemArray[1].ToString();
                        }
                        else
                        {
                            dateText = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        dateText = DateTime.MinValue.ToString();
                    }
                    this.ia = this.ia.Replace(b.ar.Ю(), b.ar.Э() + dateText + b.ar.Щ());
                }
            }
            catch (Exception exception)
            {
                // Logged and swallowed; ia may hold only some of the replacements.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.Я(), exception.Message);
            }
        }
    }
}
