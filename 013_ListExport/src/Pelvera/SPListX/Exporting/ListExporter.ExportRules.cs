/*
 * Turns the export rules from the settings into one combined filter text, rewrites relative
 * date-range rules into fixed dates, decides which document versions qualify, and prepares the
 * table that records rule conditions. ApplyExportRules first has ExpandMultiValueRules split
 * multi-value sub-rules into one rule per value. It then splits the condition into groups, builds
 * one part per group through b.x.rd, and keeps the finished parts in the field he. Those parts are
 * folded together and wrapped into clImz. CreateLogTable creates RuleConditionTable only when some
 * rule setting asks for an export condition, then fills hu, hv and hw from the list, folder and
 * item rules; AddFieldColumns adds columns only once that table exists. IsVersionExportable
 * compares hw, as written by EvaluateItemRules, with b.ar.Ъ(), so its date gate depends on
 * CreateLogTable having run first.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Text;
using Pelvera.SPListX.Exporting.Model;

namespace Pelvera.SPListX.Exporting
{
    public partial class ListExporter : g, IMetadataTracker, __na963f81adc3205f5338c655e.C0mct
    {
        /// <summary>
        /// Verify the export condition based on rules specified (Various types of condition can be specified)
        /// </summary>
        /// <param name="rules"></param>
        /// <param name="condition"></param>
        private void ApplyExportRules(List<Pelvera.SPListX.Exporting.Model.ExportRules> rules, string condition)
        {
            // The whole method sits in one try block, so a failure in splitting, indexing or
            // joining is only logged. The caller carries on, and clImz keeps whatever value it was
            // last given.
            try
            {
                // Only the end of each InternalRule is trimmed of parentheses and spaces before it
                // is searched for inside a group. A rule that closes a bracketed group, or has
                // trailing blanks, can still match the group text.
                char[] trimChars = {')', '(', ' '};
                // currentRule and currentGroup are passed by ref to b.x.rd. When a group ends,
                // currentGroup is stored if it was set, otherwise currentRule is stored, and then
                // both are cleared.
                b.qrUBcZ currentRule = null;
                b.o currentGroup = null;
                // Expansion comes first, so each value of a multi-value sub-rule becomes its own
                // rule. Each of those rules is matched against the groups on its own.
                rules = ExpandMultiValueRules(rules);

                // The grouped path runs only when condition contains the text returned by
                // b.x.qy(condition). Otherwise the whole expanded list goes to b.x.rk in the else
                // branch.
                if (condition.Contains(b.x.qy(condition)))
                {
                    // Empty entries are dropped, so groupIndex counts only non-empty groups in the
                    // order they appear in condition.
                    string[] groups = condition.Split(b.x.buUAz(), StringSplitOptions.RemoveEmptyEntries);
                    // groupIndex only moves forward, one step for each rule not found in the
                    // current group, so rules must come in the same order as their groups. Moving
                    // past the last group throws, and that lands in the catch at the end.
                    int groupIndex = 0;
                    // he is recreated on each call, so parts from an earlier condition never mix
                    // with this one.
                    he = new List<b.o>();
                    foreach (ExportRules rulesEntry in rules)
                    {
                        // The match is an ordinal, case-sensitive substring test of the trimmed
                        // rule text against the current group text.
                        if (groups[groupIndex].Contains(rulesEntry.InternalRule.TrimEnd(trimChars)))
                        {
                            // The rule belongs to the current group, so it is handed to b.x.rd
                            // with the running state, clImz by ref and listColumns.
                            b.x.rd(rulesEntry, ref currentRule, ref currentGroup, ref clImz,
                                                 listColumns);
                        }
                        else
                        {
                            // A rule that is not in the current group closes it. The index moves
                            // on, the finished part is stored in he, and the state is cleared
                            // before this rule starts the next part.
                            groupIndex++;
                            // he is created once before the loop, so it keeps every finished
                            // group in order.
                            if (currentGroup != null)
                            {
                                he.Add(currentGroup);
                            }
                            else
                            {
                                // No group object was built for the finished group, so the single
                                // rule is stored in its place through a cast to b.o.
                                he.Add((b.o)currentRule);
                            }
                            // Clearing both values means b.x.rd starts the new part from nothing
                            // instead of extending the part just stored.
                            currentRule = null;
                            currentGroup = null;

                            // This rule opens the new group, and it goes through the same b.x.rd
                            // call as a matching rule.
                            b.x.rd(rulesEntry, ref currentRule, ref currentGroup, ref clImz,
                                     listColumns);
                        }
                    }
                    // The last group is still pending when the loop ends. A built group is always
                    // added here.
                    if (currentGroup != null)
                    {
                        he.Add(currentGroup);
                    }
                    else if (he.Count > 1 && currentRule != null)
                    {
                        // A lone pending rule is added only when he already holds two or more
                        // parts. For example, three groups whose last group has one rule give
                        // three stored parts. Two such groups leave he with one part, and the rule
                        // stays in currentRule for the else branch below.
                        he.Add((b.o)currentRule);
                    }

                    // With two or more stored parts, all of them are joined in order. TrimmedMatch decides the
                    // method: nq when it matches Ә, np otherwise.
                    if (he.Count > 1)
                    {
                        // currentGroup is cleared so it can serve as the running result of the
                        // left fold below.
                        currentGroup = null;

                        if (string.Equals(b.x.TrimmedMatch, b.ar.Ә()))
                        {
                            // The parts are folded from the left. For four stored parts the result
                            // is nq(nq(nq(he[0], he[1]), he[2]), he[3]).
                            currentGroup = b.o.nq(he[0], he[1]);
                            for (int i = 2; i < he.Count; i++)
                            {
                                currentGroup = b.o.nq(currentGroup, he[i]);
                            }
                        }
                        else
                        {
                            // Same left fold as above, with np. For three parts the result is
                            // np(np(he[0], he[1]), he[2]).
                            currentGroup = b.o.np(he[0], he[1]);
                            for (int i = 2; i < he.Count; i++)
                            {
                                currentGroup = b.o.np(currentGroup, he[i]);
                            }
                        }
                        // The combined part's ToCaml() text is wrapped between b.ar.ә() and
                        // b.ar.Ө() and stored in clImz, which is the result of this method.
                        clImz = b.ar.ә() + currentGroup.ToCaml() + b.ar.Ө();
                    }
                    else
                    {
                        // With a single stored part, it is joined with the rule still pending from
                        // the loop. The same TrimmedMatch test chooses between ol and JoinOr.
                        if (string.Equals(b.x.TrimmedMatch, b.ar.Ә()))
                        {
                            // The array has exactly two entries: the one stored part and the rule
                            // left pending after the loop.
                            currentGroup = b.q.ol(new b.o[] {he[0], currentRule});
                        }
                        else
                        {
                            currentGroup = b.q.JoinOr(new b.o[] {he[0], currentRule});
                        }
                        // The wrapping is the same as in the multi-part case, so clImz has the
                        // same outer form on both paths.
                        clImz = b.ar.ә() + currentGroup.ToCaml() + b.ar.Ө();
                        currentGroup = null;
                        currentRule = null;
                    }
                }
                else
                {
                    // On the ungrouped path he is still reset to empty, so nothing left over from
                    // an earlier call remains. b.x.rk gets the full expanded list and clImz by
                    // ref.
                    he = new List<b.o>();
                    b.x.rk(rules, ref clImz, listColumns);
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged and nothing is rethrown, so an unusable
                // condition leaves the export running without a newly built filter.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ө(), ex.Message);
            }
        }
        /// <summary>
        /// Builds a new list in the same order as the input. A rule whose SubRules.Type is one of
        /// the six keys in af.uf, and whose Value contains b.ar.Ҹ(), is replaced by one rule per
        /// non-empty ';'-separated value. Every other rule is copied unchanged.
        /// </summary>
        private List<Pelvera.SPListX.Exporting.Model.ExportRules> ExpandMultiValueRules(
            List<
            Pelvera.SPListX.Exporting.Model.
                ExportRules> rules)
        {
            // A fresh list is returned, so the caller's list is not modified. If an exception
            // occurs, the rules added before it are returned and the rest are dropped.
            List<Pelvera.SPListX.Exporting.Model.ExportRules> expandedRules =
                new List<Pelvera.SPListX.Exporting.Model.ExportRules>();
            try
            {
                foreach (Pelvera.SPListX.Exporting.Model.ExportRules rule in rules)
                {
                    // Rules without SubRules, with a null Type, or with a Type missing from the
                    // map pass through unchanged at the two fallback adds.
                    if (rule.SubRules != null)
                    {
                        string subRuleType;
                        if ((subRuleType = rule.SubRules.Type) != null)
                        {
                            // af.uf is built on first use and then reused by every later call. It
                            // holds six b.ar strings mapped to 0 through 5.
                            if (af.uf == null)
                            {
                                Dictionary<string, int> typeMap =
                                    new Dictionary<string, int>(6);
                                typeMap.Add(b.ar.Ў(), 0);
                                typeMap.Add(b.ar.Њ(), 1);
                                typeMap.Add(b.ar.Ћ(), 2);
                                typeMap.Add(b.ar.Ќ(), 3);
                                typeMap.Add(b.ar.Љ(), 4);
                                typeMap.Add(b.ar.Ј(), 5);
                                af.uf = typeMap;
                            }
                            int typeIndex;
                            // A Dictionary<string,int> made with the default comparer matches keys
                            // ordinally and case-sensitively. A Type that differs only in letter
                            // case therefore skips expansion.
                            if (af.uf.TryGetValue(subRuleType, out typeIndex))
                            {
                                // All six indices share one branch, so the map acts only as a
                                // membership test for the allowed types.
                                switch (typeIndex)
                                {
                                    case 0:
                                    case 1:
                                    case 2:
                                    case 3:
                                    case 4:
                                    case 5:
                                        // Only a Value containing b.ar.Ҹ() is split. Any other
                                        // value of an allowed type is kept as the original single
                                        // rule.
                                        if (rule.SubRules.Value.Contains(b.ar.
                                                Ҹ()))
                                        {
                                            // Splitting on ';' keeps empty pieces, for example
                                            // from a trailing or doubled separator. They are
                                            // skipped by the IsNullOrEmpty test below, so a
                                            // passing Value of "A;;B;" yields two rules.
                                            string[] values =
                                                rule.SubRules.Value.Split(';');
                                            // valueCount counts only non-empty values, so empty
                                            // pieces before the first real value do not change
                                            // which rule counts as the first.
                                            int valueCount = 0;
                                            // prefix is the part of DisplayRule before the first
                                            // b.ar.р(). If that text is missing, IndexOf returns
                                            // -1, Substring throws, and the catch returns the
                                            // partial list.
                                            int openIndex = rule.DisplayRule.IndexOf(
                                                b.ar.р());
                                            string prefix = rule.DisplayRule.
                                                Substring(
0, openIndex);
                                            // fieldPart runs from the start of DisplayRule through
                                            // the first character at the position of b.ar.ќ(), so
                                            // it already contains prefix. Without b.ar.ќ(),
                                            // IndexOf gives -1, plus 1 is 0, and fieldPart is
                                            // empty.
                                            string fieldPart = rule.DisplayRule.
                                                Substring(
0, rule.DisplayRule.IndexOf(b.ar.ќ()) + 1);

                                            foreach (string value in values)
                                            {
                                                if (!string.IsNullOrEmpty(value))
                                                {
                                                    valueCount++;
                                                    // Each new rule's text is fieldPart, b.ar.Π(), the
                                                    // sub-rule's Operator, b.ar.ҹ(), this single value
                                                    // and b.ar.љ(), joined in that order.
                                                    string ruleText =
                                                        fieldPart + b.ar.Π() +
                                                        rule.SubRules.Operator +
                                                        b.ar.ҹ() + value +
                                                        b.ar.љ();
                                                    // When the original rule had nothing before
                                                    // b.ar.р(), every value after the first gets
                                                    // b.ar.Һ() in front. The first value, and all values
                                                    // of a rule with a prefix, keep fieldPart as it is.
                                                    if (valueCount > 1 &&
                                                        string.IsNullOrEmpty(
                                                            prefix))
                                                    {
                                                        ruleText = b.ar.Һ() + ruleText;
                                                    }
                                                    // The new rule takes ruleText and an empty second
                                                    // argument. Its SubRules copies the original names,
                                                    // operator and type but holds only this one value,
                                                    // with b.ar.ur() as the last argument.
                                                    ExportRules newRule =
                                                        new ExportRules(ruleText, "");
                                                    newRule.SubRules =
                                                        new Pelvera.SPListX.
                                                            Exporting.Model.
                                                                MetadataSubRules
                                                            (rule.SubRules.
                                                                DisplayName,
                                                                rule.SubRules.
                                                                    InternalName,
                                                                rule.SubRules.
                                                                    Operator, value,
                                                                rule.SubRules.
                                                                    Type, b.ar.
                                                                    ur());
                                                    expandedRules.Add(newRule);
                                                }
                                            }
                                            // continue skips the fallback add further down, so the
                                            // original multi-value rule is replaced by its
                                            // expansions and does not also appear itself.
                                            continue;
                                        }
                                        else
                                        {
                                            // An allowed type without b.ar.Ҹ() in Value stays as
                                            // one rule. continue keeps it from being added a
                                            // second time below.
                                            expandedRules.Add(rule);
                                            continue;
                                        }
                                }
                            }
                        }
                        // Reached when Type is null or is not a key in af.uf, so the rule is kept
                        // as given.
                        expandedRules.Add(rule);
                    }
                    else
                    {
                        expandedRules.Add(rule);
                    }
                }
            }
            catch (Exception ex)
            {
                // The failure is logged, and the list built so far is still returned below.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.ұ(), b.ar.һ(), ex.Message);
            }
            return expandedRules;
        }
        /// <summary>
        /// Get the boundary date of the specified date.
        /// </summary>
        /// <param name="dateTime"></param>
        private DateTime GetBoundaryDate(DateTime dateTime)
        {
            DateTime boundaryDate;
            try
            {
                // Subtracts currentList.b3xyB() minutes and keeps only the calendar date. For
                // example, a time of 03:00 minus 330 minutes is 21:30 on the day before, so the
                // day before is returned. With 0 the date stays the same, and a negative count
                // moves forward.
                boundaryDate = dateTime.AddMinutes(-currentList.b3xyB()).Date;
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.ұ(), b.ar.ҳ(), ex.Message);
                // DateTime.MinValue on failure makes any lower bound built from it accept every
                // date, because modified.Date >= MinValue always holds.
                return DateTime.MinValue;
            }
            return boundaryDate;
        }

        /// <summary>
        /// Verify the export condition based on rules specified (versions in libraries)
        /// </summary>
        /// <param name="version"></param>
        /// <param name="modified"></param>
        internal bool IsVersionExportable(int versionNumber, Version version, DateTime modified)
        {
            // canExport is set here and is not changed anywhere below, so the canExport && tests
            // always reach the VersionType comparison.
            bool canExport = true;
            // The date gate applies only when hw, the joined item-rule text, equals b.ar.Ъ(). It
            // runs before any VersionType check, so it can reject a version whatever type is
            // chosen.
            if (string.Equals(hw, b.ar.Ъ()))
            {
                int comparison = DateTime.Compare(modified, gt);
                // A comparison of zero or less means modified is earlier than gt or equal to it.
                // Only versions modified strictly after gt get past this gate.
                if (comparison < 0 || comparison == 0)
                {
                    return false;
                }
            }
            if (canExport && fz.FileOptions.VersionType ==
                        Pelvera.SPListX.Exporting.Model.FileOptions.
                            ExportVersionType.LatestVersion)
            {
                // LatestVersion accepts every version that passed the date gate, without looking
                // at the version number or the date options.
                return true;
            }
            if (canExport && fz.FileOptions.VersionType ==
                     Pelvera.SPListX.Exporting.Model.FileOptions.
                         ExportVersionType.SpecificVersions)
            {
                // Both ends of the range are inclusive. The bounds are converted from text by
                // VersionLabelValue before comparison. For example, with a range from 1.0 to 2.0, both 1.0
                // and 2.0 qualify.
                return (version >=
                       RemoteSiteModel.VersionLabelValue.ParseLabel
                           (fz.FileOptions.VersionStartRange.ToString()) &&
                       version <=
                       RemoteSiteModel.VersionLabelValue.ParseLabel(fz.FileOptions.VersionEndRange.ToString
                           ()));
            }
            // The bounds pass through GetBoundaryDate, which shifts them by currentList.b3xyB()
            // minutes and drops the time. modified is only cut to its date and is not shifted.
            if (canExport && fz.FileOptions.VersionType ==
                     Pelvera.SPListX.Exporting.Model.FileOptions.
                         ExportVersionType.SpecificDateVersions)
            {
                // With ExportVersionWithEndDate both dates are inclusive, so a version modified on
                // the end boundary day at any hour qualifies. Without it there is only a lower
                // bound.
                if (fz.FileOptions.ExportVersionWithEndDate)
                {
                    return (modified.Date >= GetBoundaryDate(fz.FileOptions.VersionStartDate) &&
                           modified.Date <= GetBoundaryDate(fz.FileOptions.VersionEndDate));
                }
                else
                {
                    return modified.Date >= GetBoundaryDate(fz.FileOptions.VersionStartDate);
                }
            }
            if (canExport && fz.FileOptions.VersionType ==
                     Pelvera.SPListX.Exporting.Model.FileOptions.
                         ExportVersionType.MajorVersions)
            {
                // Major versions are those with a minor component of 0. For example, 3.0 qualifies
                // and 3.2 does not.
                return version.Minor == 0;
            }
            if (canExport && fz.FileOptions.VersionType ==
                     Pelvera.SPListX.Exporting.Model.FileOptions.
                         ExportVersionType.MinorVersions)
            {
                // The exact opposite of the major test: 3.2 qualifies and 3.0 does not.
                return (version.Minor != 0);
            }

            // A VersionType other than the five handled above rejects every version.
            return false;
        }
        /// <summary>
        /// Fetch date from settings content, while initially created by user
        /// </summary>
        private DateTime GetSettingsDate()
        {
            // Today's date is the fallback returned when hz cannot be read or parsed.
            DateTime settingsDate = DateTime.Today;
            try
            {
                // Takes the text after the first '#', drops any trailing '#', and parses the rest
                // with the current culture. Without any '#', IndexOf gives -1 and plus 1 is 0, so
                // the whole of hz is parsed.
                settingsDate = DateTime.Parse(hz.Substring(hz.IndexOf('#') + 1).
                    TrimEnd('#'));
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.ұ(), b.ar.Ҳ(), ex.Message);
            }
            return settingsDate;
        }

        #region XPathFilter

        /// <summary>
        /// Extract fieldvalue based on the index number from xml content
        /// </summary>
        /// <param name="field"></param>
        /// <param name="index"></param>

        private string GetFieldValue(
            RemoteSiteModel.RemoteListField field,
            string index)
        {
            // Keys are positions written as strings and values are distinct InnerText entries.
            // Repeated texts are skipped and do not use up a position, so children A, B, A, C map
            // "0" to A, "1" to B and "2" to C.
            Dictionary<string, string> fieldValues = new Dictionary<string, string>();
            string value = string.Empty;
            try
            {
                // The child nodes are read from the first child of the node returned by
                // field.Vkdgi(). A null result there throws and is logged.
                System.Xml.XmlNode rootNode = field.Vkdgi().FirstChild;
                int position = 0;
                foreach (System.Xml.XmlNode childNode in rootNode.ChildNodes)
                {
                    if (!fieldValues.ContainsValue(childNode.InnerText))
                    {
                        fieldValues.Add(position.ToString(), childNode.InnerText);
                        position++;
                    }
                }

                // For an index that is not found, TryGetValue sets value to null, replacing the
                // string.Empty set earlier. Callers can therefore get null as well as text.
                fieldValues.TryGetValue(index, out value);
            }
            catch (Exception ex)
            {
                // When an exception occurs before the lookup, value is still string.Empty when it
                // is returned.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.Ұ(), ex.Message);
            }

            return value;
        }

        #endregion

        #region User Settings Based Filter

        /// <summary>
        /// Creates Data Table to compile log. To be written to view
        /// </summary>
        private void CreateLogTable()
        {
            try
            {
                // ht records whether any of the list, folder or item settings asks for an export
                // condition. When none does, RuleConditionTable is not created here, and
                // AddFieldColumns then does nothing because it checks for null.
                ht = fz.ListRuleSettings.ApplyExportCondition || fz.FolderRuleSettings.ApplyExportCondition || fz.ItemRuleSettings.ApplyExportCondition;
                if (ht)
                {
                    // The table starts with 21 fixed columns: four DateTime, one double, twelve
                    // string, one double and then three string. AddFieldColumns later skips any
                    // field name that already matches one of them.
                    RuleConditionTable = new DataTable();
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.А(),
                                                   typeof(DateTime)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.Б(),
                                                   typeof(DateTime)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.В(),
                                                   typeof(DateTime)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.Г(),
                                                   typeof(DateTime)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.Д(),
                                                   typeof(double)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.Е(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.Ж(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.Й(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.М(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.К(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.Л(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.Р(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.П(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.С(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.О(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.Н(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.З(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.И(),
                                                   typeof(double)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.У(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.Ф(),
                                                   typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.ar.Т(),
                                                   typeof(string)));

                    // The inner try keeps a rule-evaluation failure apart from the table setup, so
                    // the table stays in place. The evaluation order is list, folder, item, and
                    // each writes its own field: hu, hv and hw.
                    try
                    {
                        List<ExportRules> ruless =
                            fz.MetadataRules;

                        EvaluateListRules(ruless);

                        List<ExportRules> folderRulesss =
                            fz.FolderMetadataRules;

                        EvaluateFolderRules(folderRulesss);

                        List<ExportRules> itemRulesss =
                            fz.ItemMetadataRules;

                        EvaluateItemRules(itemRulesss);
                    }
                    catch (Exception e)
                    {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.Ү(), e.Message);
                    }
                }
            }
            catch (Exception e)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ү(), e.Message);
            }
        }
        /// <summary>
        /// Evaluates the date record represented by the string and Computes final date
        /// </summary>
        /// <param name="rulesList"></param>
        private void EvaluateListRules(List<ExportRules> rulesList)
        {
            try
            {
                StringBuilder builder = new StringBuilder();
                DateTime startDate;
                DateTime endDate;

                foreach (ExportRules rulesEntry in rulesList)
                {
                    if (!string.IsNullOrEmpty(rulesEntry.InternalRule))
                    {
                        // The field name is the text between the first b.ar.р() and the first
                        // b.ar.ќ(), trimmed. This assumes b.ar.р() comes before b.ar.ќ();
                        // otherwise the length is negative and Substring throws into the catch.
                        int openIndex = rulesEntry.InternalRule.IndexOf(b.ar.р());
                        int closeIndex = rulesEntry.InternalRule.IndexOf(b.ar.ќ());
                        string fieldName = rulesEntry.InternalRule.Substring(openIndex + 1, closeIndex - (openIndex + 1)).Trim();
                        // prefix is empty when b.ar.р() is at the start or is missing (index 0 or
                        // -1). This list version is the only one of the three that guards this
                        // case.
                        string prefix = openIndex > 0 ? rulesEntry.InternalRule.Substring(0, openIndex) : string.Empty;
                        if (rulesEntry.InternalRule.Contains(b.ar.ў()))
                        {
                            // dateRange is the DisplayRule text after the last b.ar.р(), minus the
                            // final character of DisplayRule. The name is read from DisplayRule,
                            // while fieldName and prefix come from InternalRule.
                            string dateRange =
                                rulesEntry.DisplayRule.Substring(
                                    rulesEntry.DisplayRule.LastIndexOf(
                                        b.ar.р()) + 1,
                                    rulesEntry.DisplayRule.Length - 1 -
                                    (rulesEntry.DisplayRule.LastIndexOf(
                                        b.ar.р()) + 1));
                            // Range names are compared with the invariant culture, ignoring case.
                            // A name that matches none of the eight choices leaves InternalRule as
                            // it was.
                            if (string.Equals(dateRange, b.ar.џ(),
                                              StringComparison.
                                                  InvariantCultureIgnoreCase))
                            {
                                // lq fills startDate and endDate for the chosen DateRangeEnum
                                // value. Only the date part of each is used, through
                                // ToShortDateString.
                                lq(DateRangeEnum.WithinThisWeek, out startDate,
                                   out endDate);
                                // A range rule names the field twice: once with b.ar.Ґ() before
                                // the start date, and once with b.ar.Ғ() before the end date,
                                // joined by b.ar.ґ(). The dates follow the current culture's short
                                // date format.
                                string rule = prefix + b.ar.р() + fieldName +
                                    b.ar.Ґ() + startDate.ToShortDateString() +
                                    b.ar.ґ() + fieldName + b.ar.Ғ() +
                                    endDate.ToShortDateString() + b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.ғ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.WithinThisMonth, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName +
                                    b.ar.Ґ() + startDate.ToShortDateString() +
                                    b.ar.ґ() + fieldName + b.ar.Ғ() +
                                    endDate.ToShortDateString() + b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Җ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.WithinLastWeek, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName +
                                    b.ar.Ґ() + startDate.ToShortDateString() +
                                    b.ar.ґ() + fieldName + b.ar.Ғ() +
                                    endDate.ToShortDateString() + b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.җ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.WithinLastMonth, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName +
                                    b.ar.Ґ() + startDate.ToShortDateString() +
                                    b.ar.ґ() + fieldName + b.ar.Ғ() +
                                    endDate.ToShortDateString() + b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Қ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.ChangedOnToday, out startDate,
                                   out endDate);
                                // Single-day ranges use only endDate with b.ar.қ(), and startDate
                                // from lq is ignored.
                                string rule = prefix + b.ar.р() + fieldName +
                                    b.ar.қ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Ҝ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.ChangedOnYesterday, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName +
                                    b.ar.қ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.ҝ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.LastOneWeek, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName +
                                    b.ar.Ґ() + startDate.ToShortDateString() +
                                    b.ar.ґ() + fieldName + b.ar.Ғ() +
                                    endDate.ToShortDateString() + b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Ң(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.LastTwoWeek, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName +
                                    b.ar.Ґ() + startDate.ToShortDateString() +
                                    b.ar.ґ() + fieldName + b.ar.Ғ() +
                                    endDate.ToShortDateString() + b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                        }
                    }
                    // Every rule is appended whether or not it was rewritten, including one with
                    // an empty InternalRule. Each is followed by b.ar.Π().
                    builder.Append(rulesEntry.InternalRule + b.ar.Π());
                    // hu is rebuilt on every pass, so after the loop it holds the full joined text
                    // with leading and trailing whitespace removed. With an empty rule list hu is
                    // not assigned.
                    hu = builder.ToString().Trim();
                }
            }
            catch (Exception e)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ң(), e.Message);
            }
        }
        /// <summary>
        /// Evaluates the date record represented by the string and Computes final date
        /// </summary>
        /// <param name="rulesList"></param>
        private void EvaluateFolderRules(List<ExportRules> rulesList)
        {
            try
            {
                StringBuilder builder = new StringBuilder();
                int openIndex;
                int closeIndex;
                string prefix;
                string fieldName;
                string dateRange;
                DateTime startDate;
                DateTime endDate;

                foreach (ExportRules rulesEntry in rulesList)
                {
                    if (!string.IsNullOrEmpty(rulesEntry.InternalRule))
                    {
                        openIndex = rulesEntry.InternalRule.IndexOf(b.ar.р());
                        closeIndex = rulesEntry.InternalRule.IndexOf(b.ar.ќ());
                        // Here prefix is taken without a guard, so every non-empty InternalRule
                        // must contain b.ar.р(). A missing one gives Substring(0, -1), which
                        // throws, stops the loop, and leaves hv as it was.
                        prefix = rulesEntry.InternalRule.Substring(0, openIndex);
                        fieldName = rulesEntry.InternalRule.Substring(openIndex + 1, closeIndex - (openIndex + 1)).Trim();
                        if (rulesEntry.InternalRule.Contains(b.ar.ў()))
                        {
                            // Same extraction as in the list rules: the text after the last
                            // b.ar.р() in DisplayRule, minus its final character.
                            dateRange =
                                rulesEntry.DisplayRule.Substring(
                                    rulesEntry.DisplayRule.LastIndexOf(
                                        b.ar.р()) + 1,
                                    rulesEntry.DisplayRule.Length - 1 -
                                    (rulesEntry.DisplayRule.LastIndexOf(
                                        b.ar.р()) + 1));
                            if (string.Equals(dateRange, b.ar.џ(),
                                              StringComparison.
                                                  InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.WithinThisWeek, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.ғ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.WithinThisMonth, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Җ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.WithinLastWeek, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.җ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.WithinLastMonth, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Қ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.ChangedOnToday, out startDate,
                                   out endDate);
                                // The today and yesterday cases build a single-date rule from
                                // endDate, like the list version.
                                string rule = prefix + b.ar.р() + fieldName + b.ar.қ() +
                                    endDate.
                                        ToShortDateString() + b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Ҝ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.ChangedOnYesterday, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.қ() +
                                    endDate.
                                        ToShortDateString() + b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.ҝ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.LastOneWeek, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Ң(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.LastTwoWeek, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                        }
                    }
                    // Each rule is appended with b.ar.Π() after it, whether it was rewritten or
                    // not.
                    builder.Append(rulesEntry.InternalRule + b.ar.Π());
                }
                // hv is assigned once after the loop, so an empty rule list gives an empty string
                // rather than leaving hv unassigned.
                hv = builder.ToString().Trim();
            }
            catch (Exception e)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ң(), e.Message);
            }
        }
        /// <summary>
        /// Evaluates the date record represented by the string and Computes final date
        /// </summary>
        /// <param name="rulesList"></param>
        private void EvaluateItemRules(List<ExportRules> rulesList)
        {
            try
            {
                StringBuilder builder = new StringBuilder();
                int openIndex;
                int closeIndex;
                string prefix;
                string fieldName;
                string dateRange;
                DateTime startDate;
                DateTime endDate;

                foreach (ExportRules rulesEntry in rulesList)
                {
                    if (!string.IsNullOrEmpty(rulesEntry.InternalRule))
                    {
                        openIndex = rulesEntry.InternalRule.IndexOf(b.ar.р());
                        closeIndex = rulesEntry.InternalRule.IndexOf(b.ar.ќ());
                        // As in the folder version, an InternalRule without b.ar.р() throws here.
                        // Because the catch then skips the assignment below, hw keeps its earlier
                        // value.
                        prefix = rulesEntry.InternalRule.Substring(0, openIndex);
                        fieldName = rulesEntry.InternalRule.Substring(openIndex + 1, closeIndex - (openIndex + 1)).Trim();
                        if (rulesEntry.InternalRule.Contains(b.ar.ў()))
                        {
                            dateRange =
                                rulesEntry.DisplayRule.Substring(
                                    rulesEntry.DisplayRule.LastIndexOf(
                                        b.ar.р()) + 1,
                                    rulesEntry.DisplayRule.Length - 1 -
                                    (rulesEntry.DisplayRule.LastIndexOf(
                                        b.ar.р()) + 1));
                            if (string.Equals(dateRange, b.ar.џ(),
                                              StringComparison.
                                                  InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.WithinThisWeek, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.ғ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.WithinThisMonth, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Җ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.WithinLastWeek, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.җ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.WithinLastMonth, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Қ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.ChangedOnToday, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.қ() +
                                    endDate.
                                        ToShortDateString() + b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Ҝ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.ChangedOnYesterday, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.қ() +
                                    endDate.
                                        ToShortDateString() + b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.ҝ(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.LastOneWeek, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                            else if (string.Equals(dateRange, b.ar.Ң(),
                                                   StringComparison.
                                                       InvariantCultureIgnoreCase))
                            {
                                lq(DateRangeEnum.LastTwoWeek, out startDate,
                                   out endDate);
                                string rule = prefix + b.ar.р() + fieldName + b.ar.Ґ() +
                                    startDate.
                                        ToShortDateString() + b.ar.ґ() + fieldName
                                    + b.ar.Ғ() + endDate.ToShortDateString() +
                                    b.ar.љ();
                                rulesEntry.InternalRule = rule;
                            }
                        }
                    }
                    builder.Append(rulesEntry.InternalRule + b.ar.Π());
                }
                // hw is set once after the loop and trimmed of whitespace. Its exact text decides
                // whether the date gate in IsVersionExportable applies.
                hw = builder.ToString().Trim();
            }
            catch (Exception e)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.us(), b.ar.ң(), e.Message);
            }
        }
        /// <summary>
        /// Create columns to data table that holds log info
        /// </summary>
        private void AddFieldColumns()
        {
            try
            {
                // Columns are added only after CreateLogTable has created the table, which happens
                // only when some rule setting applies an export condition.
                if (RuleConditionTable != null)
                {
                    // Every configured name is checked against every list field, so the work grows
                    // with the product of the two counts.
                    foreach (FieldNameCollection fieldEntry in
                        fz.FieldNameCollection)
                    {
                        foreach (
                            RemoteSiteModel.RemoteListField
                                field in (CollectionBase)
                                      currentList.GetListFields())
                        {
                            // Display names are compared ignoring case. The internal name b.ar.Ѓ()
                            // is left out, and a name already in the table is skipped, so an
                            // existing column is never added again.
                            if (string.Equals(fieldEntry.DisplayName,
                                field.GetDisplayName(),
                                              StringComparison.
                                                  InvariantCultureIgnoreCase)
                                && field.GetInternalName() != b.ar.Ѓ() &&
                                !RuleConditionTable.Columns.Contains(field.GetInternalName()))
                            {
                                // The field type name decides the column type: b.ar.Έ() gives
                                // DateTime, b.ar.Ή() and b.ar.Є() give double, and anything else
                                // gives string.
                                if (field.GetFieldTypeName() == b.ar.Έ())
                                {
                                    RuleConditionTable.Columns.Add(new DataColumn(field.
                                                                 GetInternalName(),
                                                             typeof(DateTime)))
                                        ;
                                }
                                else if (field.GetFieldTypeName() == b.ar.Ή())
                                {
                                    RuleConditionTable.Columns.Add(new DataColumn(field.
                                                                 GetInternalName(),
                                                             typeof(double)));
                                }
                                else if (field.GetFieldTypeName() == b.ar.Є())
                                {
                                    RuleConditionTable.Columns.Add(new DataColumn(field.
                                                                 GetInternalName(),
                                                             typeof(double)));
                                }
                                else
                                {
                                    RuleConditionTable.Columns.Add(new DataColumn(field.
                                                                 GetInternalName(),
                                                             typeof(string)));
                                }

                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // A failure is logged. Columns added before it stay in the table, and the rest are
                // not added.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(b.ar.vl(), b.ar.ћ(), e.Message);
            }
        }
        #endregion
    }
}
