/*
 * Turns one search-rules object into query text in three forms, reading its keyword fields (all,
 * exact phrase, any, none), its property rules and its scope name. BuildKeywordQuery puts
 * everything into one string, while BuildQueryText and BuildQueryWithLog return the keyword and
 * scope part and pass the joined property rules back through the ruleQuery reference. When the
 * rules object already holds rules, each builder first rebuilds them from the property collection
 * through CreateLookupRule or CreateRule, so the caller's object is changed as a side effect.
 * Unknown scopes, unknown properties and type mismatches are reported by overwriting the error
 * reference. Exceptions are logged and swallowed, and the text built up to that point is returned.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using App.Helpers;

namespace App.Principals
{
    /// <summary>
    /// Builds search query text from search rules.
    /// </summary>
    public class SearchQueryBuilder
    {
        /// <summary>
        /// Builds the single-string form: keyword clauses, then rule expressions checked against
        /// the managed properties, then a scope clause. Clauses are appended in that fixed order,
        /// so later clauses depend on whether the builder is still empty when they are reached.
        /// </summary>
        public static string BuildKeywordQuery(Pelvera.SharePoint.Core.SearchRules searchRules, System.Collections.Generic.List<ManagedProperty> managedProperties, ref string error, System.Collections.Generic.List<SearchCategory> categories, System.Collections.Generic.List<Pelvera.SharePoint.Core.PropertyCollection> properties)
        {
            System.Text.StringBuilder query = new System.Text.StringBuilder();
            // Regex matches found in AnyKeyword are treated as whole terms and then cut out of the
            // remaining text, so the same text is not added again as single words.
            System.Text.RegularExpressions.Regex phraseRegex = new System.Text.RegularExpressions.Regex(ResourceStrings.ehk());

            try
            {
                // Each keyword field that has text adds one clause. The eil resource is put in
                // front of a clause only when the query already holds text, so the first clause
                // never starts with it.
                if (!string.IsNullOrEmpty(searchRules.AllKeywords))
                {
                    if (!string.IsNullOrEmpty(query.ToString()))
                        query.Append(ResourceStrings.eil());

                    // AllKeywords is escaped as a whole and then placed between the eim and ehw
                    // resources.
                    query.Append(ResourceStrings.eim() + StringExtensions.FormatEscaped(searchRules.AllKeywords) + ResourceStrings.ehw());
                }
                if (!string.IsNullOrEmpty(searchRules.ExactPhrase))
                {
                    if (!string.IsNullOrEmpty(query.ToString()))
                        query.Append(ResourceStrings.eil());

                    // The phrase is quoted first and then escaped, so the quote characters added
                    // by FormatQuoted go through the escaping together with the value.
                    query.Append(ResourceStrings.ein() + StringExtensions.FormatEscaped(StringExtensions.FormatQuoted(searchRules.ExactPhrase)) + ResourceStrings.ehw());
                }
                if (!string.IsNullOrEmpty(searchRules.AnyKeyword))
                {
                    string anyKeywords = searchRules.AnyKeyword;
                    // The separator for the AnyKeyword part is eil when earlier clauses exist and
                    // eew when the query is still empty; it is used only by the first term that
                    // gets written.
                    string separator = query.Length > 0 ? ResourceStrings.eil() : ResourceStrings.eew();
                    System.Text.StringBuilder anyBuilder = new System.Text.StringBuilder();
                    System.Text.RegularExpressions.MatchCollection phraseMatches = phraseRegex.Matches(anyKeywords);

                    // A single match is written with the eio format and the separator. Two or more
                    // matches open with eip, list each match and close with ehw.
                    if (phraseMatches.Count == 1)
                    {
                        anyBuilder.AppendFormat(ResourceStrings.eio(), separator, phraseMatches[0].ToString());
                        // Replace removes every occurrence of the matched text, so if the same
                        // text matches twice, the second Replace finds nothing left to remove.
                        anyKeywords = anyKeywords.Replace(phraseMatches[0].ToString(), string.Empty);
                    }
                    else if (phraseMatches.Count > 1)
                    {
                        anyBuilder.AppendFormat(ResourceStrings.eip(), separator);

                        // For matches m0, m1 and m2 the loop writes eiq(empty, m0), eiq(eir, m1)
                        // and eiq(eir, m2), so eir goes between the listed terms and never before
                        // the first one.
                        for (int i = 0; i <= phraseMatches.Count - 1; i++)
                        {
                            anyBuilder.AppendFormat(ResourceStrings.eiq(), i > 0 ? ResourceStrings.eir() : string.Empty,
                                phraseMatches[i].ToString());
                            anyKeywords = anyKeywords.Replace(phraseMatches[i].ToString(), string.Empty);
                        }

                        anyBuilder.Append(ResourceStrings.ehw());
                    }

                    // The leftover text is split into words only when it contains the eew resource
                    // string. Otherwise any non-empty leftover is appended whole through eiq with
                    // the separator, and an empty leftover adds nothing.
                    if (anyKeywords.Contains(ResourceStrings.eew()))
                    {
                        // RemoveEmptyEntries drops the blanks left by removed matches and repeated
                        // spaces: a leftover of "  c  d" gives two words, c and d.
                        string[] words = anyKeywords.Split(new char[] { ' ' }, System.StringSplitOptions.RemoveEmptyEntries);
                        int wordCount = words.Length;

                        if (wordCount == 1)
                        {
                            // A lone word opens the part with eio and the separator when no match
                            // was written, and is appended with eis after earlier matches.
                            if (string.IsNullOrEmpty(anyBuilder.ToString()))
                                anyBuilder.AppendFormat(ResourceStrings.eio(), separator, words[0]);
                            else
                                anyBuilder.AppendFormat(ResourceStrings.eis(), words[0]);
                        }
                        else if (wordCount > 1)
                        {
                            // With several words, eir is written first when matches already filled
                            // the builder, so the word list joins onto them. Each word then goes
                            // through eiq, with eir in front of every word after the first.
                            if (!string.IsNullOrEmpty(anyBuilder.ToString()))
                                anyBuilder.AppendFormat(ResourceStrings.eir());

                            for (int j = 0; j <= wordCount - 1; j++)
                            {
                                anyBuilder.AppendFormat(ResourceStrings.eiq(), j > 0 ? ResourceStrings.eir() : string.Empty,
                                    words[j]);
                            }
                        }
                    }
                    else if (!string.IsNullOrEmpty(anyKeywords))
                        anyBuilder.AppendFormat(ResourceStrings.eiq(), separator, anyKeywords);

                    // The AnyKeyword part is added in one piece after all matches and words have
                    // been processed.
                    query.Append(anyBuilder.ToString());
                }
                if (!string.IsNullOrEmpty(searchRules.NoneOfTheseWords))
                {
                    if (!string.IsNullOrEmpty(query.ToString()))
                        query.Append(ResourceStrings.eil());

                    // NoneOfTheseWords is escaped as a whole and placed between eit and eiu, after
                    // the same eil joining rule as the other keyword clauses.
                    query.Append(ResourceStrings.eit() + StringExtensions.FormatEscaped(searchRules.NoneOfTheseWords) + ResourceStrings.eiu());
                }
                // Property rules are rebuilt only when the rules object already holds at least one
                // rule; otherwise the properties list is ignored.
                if (searchRules.Rules.Count > 0)
                {
                    System.Collections.Generic.List<RuleEntry> entries = new System.Collections.Generic.List<RuleEntry>();
                    // Positions start at 1, and CreateLookupRule drops the logical operator for
                    // position 1. With three properties the first rule has no operator and the
                    // second and third keep theirs.
                    int index = 1;

                    foreach (Pelvera.SharePoint.Core.PropertyCollection property in properties)
                    {
                        // Each property becomes one entry in list order, so the rebuilt rules keep
                        // the order of the properties.
                        entries.Add(CreateLookupRule(property.locgicalOpertor, property.propertyInfo, property.value,
                            property.operatorName, index));
                        index++;
                    }

                    // A builder returns null when it throws, for example when a date value cannot
                    // be converted; those entries are dropped here so the rebuild loop sees only
                    // built entries.
                    entries.RemoveAll(item => item == null);

                    if (entries.Count > 0)
                    {
                        // The existing rules are cleared only when at least one entry was built.
                        // If every entry failed, the original rules remain and are used for the
                        // rule expressions.
                        searchRules.Rules.Clear();

                        foreach (RuleEntry entry in entries)
                        {
                            // Each entry is copied into a new Rules object. A sub-rule exists only
                            // for user-defined fields, and BuildRuleExpressions later checks it
                            // against the managed properties.
                            Pelvera.SharePoint.Core.Rules rule = new Pelvera.SharePoint.Core.Rules(entry.DisplayRule, entry.InternalRule);

                            if (entry.SubRule != null)
                                rule.subRules = new Pelvera.SharePoint.Core.SubRules(entry.SubRule.DisplayName, entry.SubRule.InternalName,
                                    entry.SubRule.RuleOperator, entry.SubRule.Value, entry.SubRule.Type, entry.SubRule.Relation);

                            searchRules.Rules.Add(rule);
                        }
                    }

                    if (!string.IsNullOrEmpty(query.ToString()))
                        query.Append(ResourceStrings.eil());

                    // The rule expressions follow the eil separator when earlier clauses exist.
                    // Rules that fail the managed-property check are left out, and their message
                    // goes into error.
                    string ruleQuery = BuildRuleExpressions(searchRules, managedProperties, ref error);
                    query.Append(ruleQuery);
                }
                if (!string.IsNullOrEmpty(searchRules.Scope))
                {
                    string category = string.Empty;

                    // The scope clause is added only when TryFindScope finds a category with that
                    // name; otherwise error holds the not-found message and no scope text is
                    // written. The clause is built from the scope name, not from the returned
                    // category.
                    if (TryFindScope(categories, ref error, searchRules.Scope, ref category))
                        query.Append(ResourceStrings.eiv() + StringExtensions.FormatQuoted(ResourceStrings.eiw()) + ResourceStrings.eix() + StringExtensions.FormatQuoted(searchRules.Scope) + ResourceStrings.ehw());
                }
            }
            catch (System.Exception ex)
            {
                // After a logged exception the method still returns the clauses appended before
                // the failure.
                Diagnostics2.LogHost.GetActiveLogWriter().WriteError(new System.Guid(), ResourceStrings.efz(), ResourceStrings.eiy(), ex.Message);
            }

            return query.ToString();
        }

        /// <summary>
        /// Builds the keyword and scope text and passes the property rules back through ruleQuery
        /// instead of including them. Keyword fields are formatted unescaped here, and the rules
        /// are joined without the managed-property check.
        /// </summary>
        public static string BuildQueryText(Pelvera.SharePoint.Core.SearchRules searchRules, System.Collections.Generic.List<ManagedProperty> managedProperties,
            System.Collections.Generic.List<SearchCategory> categories, ref string error, ref string ruleQuery,
            System.Collections.Generic.List<Pelvera.SharePoint.Core.PropertyCollection> properties)
        {
            System.Text.StringBuilder query = new System.Text.StringBuilder();

            try
            {
                System.Text.StringBuilder keywords = new System.Text.StringBuilder();

                // AllKeywords goes in raw through the eif format; unlike in BuildKeywordQuery it
                // is not escaped.
                if (!string.IsNullOrEmpty(searchRules.AllKeywords))
                    keywords.AppendFormat(ResourceStrings.eif(), searchRules.AllKeywords);
                if (!string.IsNullOrEmpty(searchRules.ExactPhrase))
                {
                    // The quoted phrase uses the ehn format when keywords already exist and is
                    // appended bare when it comes first.
                    if (!string.IsNullOrEmpty(keywords.ToString()))
                        keywords.AppendFormat(ResourceStrings.ehn(), StringExtensions.FormatQuoted(searchRules.ExactPhrase));
                    else
                        keywords.Append(StringExtensions.FormatQuoted(searchRules.ExactPhrase));
                }
                if (!string.IsNullOrEmpty(searchRules.AnyKeyword))
                {
                    string anyKeywords = searchRules.AnyKeyword;

                    if (!string.IsNullOrEmpty(keywords.ToString()))
                    {
                        keywords.AppendFormat(ResourceStrings.eig());
                        // Spaces become commas before formatting, so "red blue green" is passed to
                        // eih as "red,blue,green". When keywords already exist, eig is written
                        // first.
                        keywords.AppendFormat(ResourceStrings.eih(), anyKeywords.Replace(' ', ','));
                    }
                    else
                        keywords.AppendFormat(ResourceStrings.eih(), anyKeywords.Replace(' ', ','));
                }
                if (!string.IsNullOrEmpty(searchRules.NoneOfTheseWords))
                {
                    if (!string.IsNullOrEmpty(keywords.ToString()))
                        keywords.AppendFormat(ResourceStrings.eia(), searchRules.NoneOfTheseWords);
                    else
                        keywords.Append(searchRules.NoneOfTheseWords);
                }
                // For the current-site-and-subsites level, a clause with the web URL is appended
                // to the keywords, even when no keyword field was filled.
                if (searchRules.searchScopeLevel == Pelvera.SharePoint.Core.ScopeLevel.CurrentSiteAndSubSite)
                    keywords.AppendFormat(ResourceStrings.eii(), searchRules.WebUrl);

                // All keyword text fills one slot of the ehs format; the format is applied even
                // when the keyword text is empty.
                query.AppendFormat(ResourceStrings.ehs(), keywords.ToString());

                if (searchRules.Rules.Count > 0)
                {
                    System.Collections.Generic.List<RuleEntry> entries = new System.Collections.Generic.List<RuleEntry>();
                    int index = 1;

                    foreach (Pelvera.SharePoint.Core.PropertyCollection property in properties)
                    {
                        // CreateRule is used here instead of CreateLookupRule, so the internal
                        // rule text takes the CreateRule formats. No null entries are removed
                        // before the rebuild loop.
                        entries.Add(CreateRule(property.locgicalOpertor, property.propertyInfo, property.value, property.operatorName, index));
                        index++;
                    }

                    if (entries.Count > 0)
                    {
                        searchRules.Rules.Clear();

                        foreach (RuleEntry entry in entries)
                        {
                            Pelvera.SharePoint.Core.Rules rule = new Pelvera.SharePoint.Core.Rules(entry.DisplayRule, entry.InternalRule);

                            if (entry.SubRule != null)
                                rule.subRules = new Pelvera.SharePoint.Core.SubRules(entry.SubRule.DisplayName, entry.SubRule.InternalName, entry.SubRule.RuleOperator,
                                    entry.SubRule.Value, entry.SubRule.Type, entry.SubRule.Relation);

                            searchRules.Rules.Add(rule);
                        }
                    }

                    // ruleQuery is assigned only when rules exist, so otherwise the caller's value
                    // is left unchanged.
                    ruleQuery = JoinInternalRules(searchRules, managedProperties, ref error);
                }

                if (!string.IsNullOrEmpty(searchRules.Scope))
                {
                    string category = string.Empty;

                    // Unlike BuildKeywordQuery, the category name returned by the lookup is put
                    // into the eij format.
                    if (TryFindScope(categories, ref error, searchRules.Scope, ref category))
                        query.AppendFormat(ResourceStrings.eij(), category);
                }
            }
            catch (System.Exception ex)
            {
                Diagnostics2.LogHost.GetActiveLogWriter().WriteError(new System.Guid(), ResourceStrings.efz(), ResourceStrings.eik(), ex.Message);
            }

            return query.ToString();
        }

        /// <summary>
        /// Works like BuildQueryText, but starts with the ehl prefix, splits regex matches out of
        /// AnyKeyword as BuildKeywordQuery does, uses its own set of formats, and writes the
        /// finished query to the log.
        /// </summary>
        public static string BuildQueryWithLog(Pelvera.SharePoint.Core.SearchRules searchRules, System.Collections.Generic.List<ManagedProperty> managedProperties, System.Collections.Generic.List<SearchCategory> categories,
            ref string error, ref string ruleQuery, System.Collections.Generic.List<Pelvera.SharePoint.Core.PropertyCollection> properties)
        {
            System.Text.StringBuilder query = new System.Text.StringBuilder();
            System.Text.RegularExpressions.Regex phraseRegex = new System.Text.RegularExpressions.Regex(ResourceStrings.ehk());

            try
            {
                // The ehl prefix is written before any keyword processing, so it appears even when
                // every keyword field is empty.
                query.Append(ResourceStrings.ehl());
                System.Text.StringBuilder keywords = new System.Text.StringBuilder();

                if (!string.IsNullOrEmpty(searchRules.AllKeywords))
                    keywords.AppendFormat(ResourceStrings.ehm(), searchRules.AllKeywords);
                if (!string.IsNullOrEmpty(searchRules.ExactPhrase))
                {
                    if (!string.IsNullOrEmpty(keywords.ToString()))
                        keywords.AppendFormat(ResourceStrings.ehn(), StringExtensions.FormatQuoted(searchRules.ExactPhrase));
                    else
                        keywords.Append(StringExtensions.FormatQuoted(searchRules.ExactPhrase));
                }
                if (!string.IsNullOrEmpty(searchRules.AnyKeyword))
                {
                    string anyKeywords = searchRules.AnyKeyword;
                    System.Text.StringBuilder anyBuilder = new System.Text.StringBuilder();
                    // The same resource regex is applied to AnyKeyword. Matched text is listed
                    // first and removed, and only the remaining text is split into words.
                    System.Text.RegularExpressions.MatchCollection phraseMatches = phraseRegex.Matches(anyKeywords);

                    if (phraseMatches.Count == 1)
                    {
                        anyBuilder.AppendFormat(ResourceStrings.eho(), phraseMatches[0].ToString());
                        anyKeywords = anyKeywords.Replace(phraseMatches[0].ToString(), string.Empty);
                    }
                    else if (phraseMatches.Count > 1)
                    {
                        // Two or more matches open with ehp. Each match goes through ehq, with ehr
                        // in front of every match after the first.
                        anyBuilder.AppendFormat(ResourceStrings.ehp());

                        for (int i = 0; i <= phraseMatches.Count - 1; i++)
                        {
                            anyBuilder.AppendFormat(ResourceStrings.ehq(), i > 0 ? ResourceStrings.ehr() : string.Empty,
                                phraseMatches[i].ToString());
                            anyKeywords = anyKeywords.Replace(phraseMatches[i].ToString(), string.Empty);
                        }
                    }

                    // The words and matches gathered in anyBuilder join the keywords with ehv when
                    // keywords already exist. When AnyKeyword is the first keyword text, they are
                    // appended bare and closed with ehw.
                    if (anyKeywords.Contains(ResourceStrings.eew()))
                    {
                        string[] words = anyKeywords.Split(new char[] { ' ' }, System.StringSplitOptions.RemoveEmptyEntries);
                        int wordCount = words.Length;

                        if (wordCount == 1)
                        {
                            if (string.IsNullOrEmpty(anyBuilder.ToString()))
                                anyBuilder.AppendFormat(ResourceStrings.ehs(), words[0]);
                            else
                                anyBuilder.AppendFormat(ResourceStrings.eht(), words[0]);
                        }
                        else if (wordCount > 1)
                        {
                            // With several words, ehp opens the list when nothing is in the
                            // builder yet. Otherwise ehr joins the words onto the matches already
                            // written.
                            if (string.IsNullOrEmpty(anyBuilder.ToString()))
                                anyBuilder.AppendFormat(ResourceStrings.ehp());
                            else
                                anyBuilder.AppendFormat(ResourceStrings.ehr());

                            for (int j = 0; j <= wordCount - 1; j++)
                            {
                                anyBuilder.AppendFormat(ResourceStrings.ehu(), j > 0 ? ResourceStrings.ehr() : string.Empty,
                                    words[j]);
                            }
                        }

                        if (!string.IsNullOrEmpty(keywords.ToString()))
                            keywords.AppendFormat(ResourceStrings.ehv(), anyBuilder.ToString());
                        else
                            keywords.Append(anyBuilder.ToString() + ResourceStrings.ehw());
                    }
                    else
                    {
                        // Without the eew string, the leftover text is added whole through ehx.
                        // The builder is then wrapped with ehy after existing keywords or with ehz
                        // when it comes first; this happens even when the builder is empty.
                        if (!string.IsNullOrEmpty(anyKeywords))
                            anyBuilder.AppendFormat(ResourceStrings.ehx(), anyKeywords);

                        if (!string.IsNullOrEmpty(keywords.ToString()))
                            keywords.AppendFormat(ResourceStrings.ehy(), anyBuilder.ToString());
                        else
                            keywords.AppendFormat(ResourceStrings.ehz(), anyBuilder.ToString());
                    }
                }
                if (!string.IsNullOrEmpty(searchRules.NoneOfTheseWords))
                {
                    if (!string.IsNullOrEmpty(keywords.ToString()))
                        keywords.AppendFormat(ResourceStrings.eia(), searchRules.NoneOfTheseWords);
                    else
                        keywords.Append(searchRules.NoneOfTheseWords);
                }
                if (searchRules.searchScopeLevel == Pelvera.SharePoint.Core.ScopeLevel.CurrentSiteAndSubSite)
                    keywords.AppendFormat(ResourceStrings.eib(), searchRules.WebUrl);

                // The keyword text is placed into eic after the ehl prefix, and a scope clause may
                // follow it.
                query.AppendFormat(ResourceStrings.eic(), keywords.ToString());

                if (searchRules.Rules.Count > 0)
                {
                    System.Collections.Generic.List<RuleEntry> entries = new System.Collections.Generic.List<RuleEntry>();
                    int index = 1;

                    foreach (Pelvera.SharePoint.Core.PropertyCollection property in properties)
                    {
                        entries.Add(CreateRule(property.locgicalOpertor, property.propertyInfo, property.value,
                            property.operatorName, index));
                        index++;
                    }

                    if (entries.Count > 0)
                    {
                        searchRules.Rules.Clear();

                        foreach (RuleEntry entry in entries)
                        {
                            Pelvera.SharePoint.Core.Rules rule = new Pelvera.SharePoint.Core.Rules(entry.DisplayRule, entry.InternalRule);

                            if (entry.SubRule != null)
                                rule.subRules = new Pelvera.SharePoint.Core.SubRules(entry.SubRule.DisplayName, entry.SubRule.InternalName,
                                    entry.SubRule.RuleOperator, entry.SubRule.Value, entry.SubRule.Type, entry.SubRule.Relation);

                            searchRules.Rules.Add(rule);
                        }
                    }

                    // Like BuildQueryText, the rule text goes back through ruleQuery without the
                    // managed-property check, and only when rules exist.
                    ruleQuery = JoinInternalRules(searchRules, managedProperties, ref error);
                }

                if (!string.IsNullOrEmpty(searchRules.Scope))
                {
                    string category = string.Empty;

                    if (TryFindScope(categories, ref error, searchRules.Scope, ref category))
                        query.AppendFormat(ResourceStrings.eid(), category);
                }
            }
            catch (System.Exception ex)
            {
                Diagnostics2.LogHost.GetActiveLogWriter()
                    .WriteError(new System.Guid(), ResourceStrings.efz(), ResourceStrings.eie(), ex.Message);
            }

            // The query is logged after the try block, so the text that was built is logged even
            // when an exception cut the build short.
            Diagnostics2.LogHost.GetActiveLogWriter()
                .WriteLine(new System.Guid(), ResourceStrings.efz(), ResourceStrings.eie(), query.ToString());

            return query.ToString();
        }

        /// <summary>
        /// Concatenates each rule's internal text in order. A rule whose internal text starts with
        /// the ehg or ehi prefix wraps everything gathered so far instead of being appended.
        /// </summary>
        public static string JoinInternalRules(Pelvera.SharePoint.Core.SearchRules searchRules, System.Collections.Generic.List<ManagedProperty> managedProperties,
            ref string error)
        {
            System.Text.StringBuilder result = new System.Text.StringBuilder();

            try
            {
                foreach (Pelvera.SharePoint.Core.Rules rule in searchRules.Rules)
                {
                    // The prefix test and the characters cut off must match: three characters are
                    // dropped for ehg and two for ehi. For rules R1 (plain) and then R2 (starting
                    // with ehg), the result is ehh formatted with R2 minus its first three
                    // characters and with R1. Rules after R2 are appended after that wrapped text.
                    if (rule.InternalRule.StartsWith(ResourceStrings.ehg()))
                    {
                        string combined = string.Format(ResourceStrings.ehh(), rule.InternalRule.Substring(3),
                            result.ToString());
                        result.Clear();
                        result.Append(combined);
                    }
                    else if (rule.InternalRule.StartsWith(ResourceStrings.ehi()))
                    {
                        string combined = string.Format(ResourceStrings.ehj(), rule.InternalRule.Substring(2),
                            result.ToString());
                        result.Clear();
                        result.Append(combined);
                    }
                    else
                        result.Append(rule.InternalRule);
                }
            }
            catch (System.Exception ex)
            {
                Diagnostics2.LogHost.GetActiveLogWriter().WriteError(new System.Guid(), ResourceStrings.egk(), ResourceStrings.egp(), ex.Message);
            }

            return result.ToString();
        }

        /// <summary>
        /// Builds the display text and internal query text for one property rule. The text depends
        /// on the operator name and on the property type, and the rules are tested in order so that
        /// the first match wins. Returns null if anything throws.
        /// </summary>
        public static RuleEntry CreateRule(string logicalOperator, Pelvera.SharePoint.Core.PropertyInfo propertyInfo, string value, string operatorName,
            int position)
        {
            string displayRule = string.Empty;
            string internalRule = string.Empty;
            RuleEntry entry = null;
            UserFieldSubRule subRule = null;

            try
            {
                // The logical operator is cleared for position 1, so the first rule in a list
                // never starts with one.
                logicalOperator = position > 1 ? logicalOperator : "";

                // A sub-rule is made only for user-defined fields that have an internal name. It
                // carries the type and operator that BuildRuleExpressions checks against the
                // managed properties.
                if (propertyInfo.PropertyFrom == Pelvera.SharePoint.Core.PropertyComeFrom.UserDefinedFields)
                {
                    subRule = null;

                    if (!string.IsNullOrEmpty(propertyInfo.PropertyInternalName))
                        subRule = new UserFieldSubRule(propertyInfo.PropertyDisplayName, propertyInfo.PropertyInternalName, operatorName, value, propertyInfo.PropertyType, logicalOperator);
                }

                // The three operator-name tests come before the property-type tests, so eev, efb
                // and efe produce the same internal format for every property type.
                if (operatorName == ResourceStrings.eev())
                {
                    internalRule = string.Format(ResourceStrings.egq(), logicalOperator, propertyInfo.PropertyInternalName, value);
                    displayRule = logicalOperator + ResourceStrings.eez() + propertyInfo.PropertyDisplayName + ResourceStrings.egr() + operatorName + ResourceStrings.eew() + StringExtensions.FormatEscaped(value);
                }
                else if (operatorName == ResourceStrings.efb())
                {
                    internalRule = string.Format(ResourceStrings.egq(), logicalOperator, propertyInfo.PropertyInternalName, value);
                    displayRule = string.Format(ResourceStrings.efd(), logicalOperator, propertyInfo.PropertyDisplayName, operatorName, StringExtensions.FormatEscaped(value));
                }
                else if (operatorName == ResourceStrings.efe())
                {
                    internalRule = string.Format(ResourceStrings.egs(), logicalOperator, propertyInfo.PropertyInternalName, value);
                    displayRule = string.Format(ResourceStrings.efd(), logicalOperator, propertyInfo.PropertyDisplayName, operatorName, StringExtensions.FormatEscaped(value));
                }
                else if (propertyInfo.PropertyType == ResourceStrings.efg())
                {
                    // For properties of type efg, the operators efi and ebc share one format, efp
                    // and efq share another, efr has its own, and any other operator falls back to
                    // egw.
                    if (operatorName == ResourceStrings.efi() || operatorName == ResourceStrings.ebc())
                        internalRule = string.Format(ResourceStrings.egt(), logicalOperator, propertyInfo.PropertyInternalName, value);
                    else if (operatorName == ResourceStrings.efp() || operatorName == ResourceStrings.efq())
                        internalRule = string.Format(ResourceStrings.egu(), logicalOperator, propertyInfo.PropertyInternalName, value);
                    else if (operatorName == ResourceStrings.efr())
                        internalRule = string.Format(ResourceStrings.egv(), logicalOperator, propertyInfo.PropertyInternalName, value);
                    else
                        internalRule = string.Format(ResourceStrings.egw(), logicalOperator, propertyInfo.PropertyInternalName, value);

                    displayRule = string.Format(ResourceStrings.efl(), logicalOperator, propertyInfo.PropertyDisplayName, operatorName, StringExtensions.FormatEscaped(value));
                }
                else if (propertyInfo.PropertyType == ResourceStrings.efm())
                {
                    displayRule = string.Format(ResourceStrings.efn(), logicalOperator, propertyInfo.PropertyDisplayName, operatorName, value);
                    string dateCondition = string.Empty;
                    // Convert.ToDateTime parses the value using the current culture and throws on
                    // text it cannot read. The exception is caught below, and the method then
                    // returns null.
                    string dateValue = string.Format(System.Convert.ToDateTime(value).ToString(ResourceStrings.egx()));

                    if (operatorName == ResourceStrings.eax())
                        dateCondition = string.Format(ResourceStrings.egy(), propertyInfo.PropertyInternalName, dateValue);
                    else if (operatorName == ResourceStrings.efi() || operatorName == ResourceStrings.ebc())
                        dateCondition = string.Format(ResourceStrings.egz(), propertyInfo.PropertyInternalName, dateValue);
                    else if (operatorName == ResourceStrings.efp() || operatorName == ResourceStrings.efq())
                        dateCondition = string.Format(ResourceStrings.eha(), propertyInfo.PropertyInternalName, dateValue);
                    else if (operatorName == ResourceStrings.efr())
                        dateCondition = string.Format(ResourceStrings.ehb(), propertyInfo.PropertyInternalName, dateValue);

                    // An operator outside the listed date operators leaves dateCondition empty, so
                    // internalRule stays the empty string.
                    if (dateCondition != string.Empty)
                        internalRule = string.Format(ResourceStrings.ehc(), logicalOperator, dateCondition);
                }
                else
                {
                    // For other property types only eax, efb, efr and efe produce internal text;
                    // any other operator leaves it empty.
                    if (operatorName == ResourceStrings.eax())
                        internalRule = string.Format(ResourceStrings.ehd(), logicalOperator, propertyInfo.PropertyInternalName, value);
                    else if (operatorName == ResourceStrings.efb())
                        internalRule = string.Format(ResourceStrings.egq(), logicalOperator, propertyInfo.PropertyInternalName, value);
                    else if (operatorName == ResourceStrings.efr() || operatorName == ResourceStrings.efe())
                        internalRule = string.Format(ResourceStrings.ehe(), logicalOperator, propertyInfo.PropertyInternalName, value);
                }

                // This assignment runs after every branch, so the returned display rule always
                // uses the efl format, whatever a branch set before.
                displayRule = string.Format(ResourceStrings.efl(), logicalOperator, propertyInfo.PropertyDisplayName, operatorName, StringExtensions.FormatEscaped(value));
                entry = new RuleEntry(displayRule, internalRule);
                entry.SubRule = subRule;
            }
            catch (System.Exception ex)
            {
                // When an exception is caught, entry is still null, so the caller receives null.
                Diagnostics2.LogHost.GetActiveLogWriter().WriteError(new System.Guid(), ResourceStrings.efz(), ResourceStrings.ehf(), ex.Message);
            }

            return entry;
        }

        /// <summary>
        /// Appends the internal text of each rule, followed by eew. Rules with a sub-rule are first
        /// matched by name against the managed properties and kept only when the types are
        /// compatible. Each failure overwrites error, so only the last message remains.
        /// </summary>
        public static string BuildRuleExpressions(Pelvera.SharePoint.Core.SearchRules searchRules, System.Collections.Generic.List<ManagedProperty> managedProperties, ref string error)
        {
            System.Text.StringBuilder result = new System.Text.StringBuilder();
            bool found = false;

            try
            {
                foreach (Pelvera.SharePoint.Core.Rules rule in searchRules.Rules)
                {
                    if (rule.subRules != null)
                    {
                        // found is reset for each rule, so a match for one rule does not count for
                        // the next.
                        found = false;

                        foreach (ManagedProperty property in managedProperties)
                        {
                            // Names are compared case-insensitively, and the loop stops at the
                            // first matching property, so later properties with the same name are
                            // never checked.
                            if (string.Compare(rule.subRules.DisplayName, property.Name,
                                System.StringComparison.InvariantCultureIgnoreCase) == 0)
                            {
                                found = true;

                                if (IsTypeCompatible(rule.subRules.type, property.Type.ToString()))
                                    result.Append(rule.InternalRule + ResourceStrings.eew());
                                else
                                {
                                    // A type mismatch drops the rule's text from the result and
                                    // sets error.
                                    error = ResourceStrings.egm();
                                }

                                break;
                            }
                        }
                        // A name with no matching managed property also drops the rule and builds
                        // an error message that includes the name.
                        if (!found)
                            error = ResourceStrings.egn() + rule.subRules.DisplayName + ResourceStrings.ego();
                    }
                    else
                        result.Append(rule.InternalRule + ResourceStrings.eew());
                }
            }
            catch (System.Exception ex)
            {
                Diagnostics2.LogHost.GetActiveLogWriter().WriteError(new System.Guid(), ResourceStrings.efz(), ResourceStrings.egp(), ex.Message);
            }

            return result.ToString();
        }

        /// <summary>
        /// Looks up a scope name among the categories, ignoring case. On success it writes the
        /// first match's Category into category and returns true. Otherwise it sets error and
        /// returns false, and category keeps its value.
        /// </summary>
        public static bool TryFindScope(System.Collections.Generic.List<SearchCategory> categories, ref string error, string scopeName, ref string category)
        {
            bool found = false;

            try
            {
                System.Collections.Generic.IEnumerable<SearchCategory> matches = categories.Cast<SearchCategory>()
                    .Where(item => string.Equals(item.Name, scopeName,
                        System.StringComparison.InvariantCultureIgnoreCase));

                // Count() runs the filter over all categories; First() then runs it again and
                // stops at the first hit.
                if (matches.Count() == 0)
                    error = ResourceStrings.egi() + scopeName + ResourceStrings.egj();
                else
                {
                    category = matches.First().Category;
                    found = true;
                }
            }
            catch (System.Exception ex)
            {
                // An exception is logged, and because found is still false the method returns
                // false.
                Diagnostics2.LogHost.GetActiveLogWriter().WriteError(new System.Guid(),
                    ResourceStrings.egk(), ResourceStrings.egl(), ex.Message);
            }

            return found;
        }

        /// <summary>
        /// Maps a rule type to the managed-property type names it accepts: three rule types accept
        /// one name each and efg accepts two. Any other rule type returns false, as does any
        /// property type that does not match exactly, since the comparison is case-sensitive.
        /// </summary>
        public static bool IsTypeCompatible(string ruleType, string propertyType)
        {
            bool compatible = false;

            if (ruleType == ResourceStrings.egb())
            {
                if (propertyType == ResourceStrings.egd())
                    compatible = true;
            }
            else if (ruleType == ResourceStrings.egc())
            {
                if (propertyType == ResourceStrings.ege())
                    compatible = true;
            }
            else if (ruleType == ResourceStrings.efm())
            {
                if (propertyType == ResourceStrings.egf())
                    compatible = true;
            }
            else if (ruleType == ResourceStrings.efg())
            {
                if (propertyType == ResourceStrings.egg() || propertyType == ResourceStrings.egh())
                    compatible = true;
            }

            return compatible;
        }

        /// <summary>
        /// Same job as CreateRule with different formats. The display text uses
        /// propertyInfo.ToString(), several branches escape or quote the value, date operators each
        /// have their own format, and unknown operators still produce text through efk.
        /// </summary>
        public static RuleEntry CreateLookupRule(string logicalOperator, Pelvera.SharePoint.Core.PropertyInfo propertyInfo, string value, string operatorName, int position)
        {
            string displayRule = string.Empty;
            string internalRule = string.Empty;
            RuleEntry entry = null;
            UserFieldSubRule subRule = null;

            try
            {
                logicalOperator = position > 1 ? logicalOperator : "";

                if (propertyInfo.PropertyFrom == Pelvera.SharePoint.Core.PropertyComeFrom.UserDefinedFields)
                {
                    subRule = null;

                    if (!string.IsNullOrEmpty(propertyInfo.PropertyInternalName))
                        subRule = new UserFieldSubRule(propertyInfo.PropertyDisplayName, propertyInfo.PropertyInternalName, operatorName, value, propertyInfo.PropertyType, logicalOperator);
                }

                if (operatorName == ResourceStrings.eev())
                {
                    // For eev the internal text uses the display name rather than the internal
                    // name. The value is wrapped in eey on both sides and the whole is escaped.
                    internalRule = logicalOperator + ResourceStrings.eew() + propertyInfo.PropertyDisplayName + ResourceStrings.eex() + StringExtensions.FormatEscaped(ResourceStrings.eey() + value
                        + ResourceStrings.eey());
                    displayRule = logicalOperator + ResourceStrings.eez() + propertyInfo.ToString() + ResourceStrings.efa() + operatorName + ResourceStrings.eew() + StringExtensions.FormatEscaped(value);
                }
                else if (operatorName == ResourceStrings.efb())
                {
                    // For efb the whole formatted rule is escaped, including the logical operator
                    // and internal name, and eey is added only after the value.
                    internalRule = StringExtensions.FormatEscaped(string.Format(ResourceStrings.efc(), logicalOperator, propertyInfo.PropertyInternalName,
                        value + ResourceStrings.eey()));
                    displayRule = string.Format(ResourceStrings.efd(), logicalOperator, propertyInfo.ToString(), operatorName, StringExtensions.FormatEscaped(value));
                }
                else if (operatorName == ResourceStrings.efe())
                {
                    // For efe, eey is added after the value and the result is quoted rather than
                    // escaped.
                    internalRule = string.Format(ResourceStrings.eff(), logicalOperator, propertyInfo.PropertyInternalName, StringExtensions.FormatQuoted(value + ResourceStrings.eey()));
                    displayRule = string.Format(ResourceStrings.efd(), logicalOperator, propertyInfo.ToString(), operatorName, StringExtensions.FormatEscaped(value));
                }
                else if (propertyInfo.PropertyType == ResourceStrings.efg())
                {
                    // For efg properties only ebc and efi have their own formats. Every other
                    // operator name is passed into efk as a fourth argument.
                    if (operatorName == ResourceStrings.ebc())
                        internalRule = string.Format(ResourceStrings.efh(), logicalOperator, propertyInfo.PropertyInternalName, value);
                    else if (operatorName == ResourceStrings.efi())
                        internalRule = string.Format(ResourceStrings.efj(), logicalOperator, propertyInfo.PropertyInternalName, value);
                    else
                        internalRule = string.Format(ResourceStrings.efk(), logicalOperator, propertyInfo.PropertyInternalName, operatorName, value);

                    displayRule = string.Format(ResourceStrings.efl(), logicalOperator, propertyInfo.ToString(), operatorName, StringExtensions.FormatEscaped(value));
                }
                else if (propertyInfo.PropertyType == ResourceStrings.efm())
                {
                    displayRule = string.Format(ResourceStrings.efn(), logicalOperator, propertyInfo.ToString(), operatorName, value);
                    string dateCondition = string.Empty;
                    // The date is parsed with the current culture and formatted with efo. An
                    // unreadable value throws, and the entry comes back null, which
                    // BuildKeywordQuery removes.
                    string dateValue = string.Format(System.Convert.ToDateTime(value).ToString(ResourceStrings.efo()));

                    if (operatorName == ResourceStrings.eax())
                        dateCondition = string.Format(ResourceStrings.efs(), propertyInfo.PropertyInternalName, dateValue);
                    else if (operatorName == ResourceStrings.efi())
                        dateCondition = string.Format(ResourceStrings.eft(), propertyInfo.PropertyInternalName, dateValue);
                    else if (operatorName == ResourceStrings.efp())
                        dateCondition = string.Format(ResourceStrings.efu(), propertyInfo.PropertyInternalName, dateValue);
                    else if (operatorName == ResourceStrings.efq())
                        dateCondition = string.Format(ResourceStrings.efv(), propertyInfo.PropertyInternalName, dateValue);
                    else if (operatorName == ResourceStrings.ebc())
                        dateCondition = string.Format(ResourceStrings.efw(), propertyInfo.PropertyInternalName, dateValue);
                    else if (operatorName == ResourceStrings.efr())
                        dateCondition = string.Format(ResourceStrings.efx(), propertyInfo.PropertyInternalName, dateValue);

                    // Date operators outside the six listed leave internalRule empty, so the entry
                    // still exists but adds no text.
                    if (!string.IsNullOrEmpty(dateCondition))
                        internalRule = string.Format(ResourceStrings.efy(), logicalOperator, dateCondition);
                }
                else
                {
                    displayRule = string.Format(ResourceStrings.efl(), logicalOperator, propertyInfo.ToString(), operatorName, StringExtensions.FormatEscaped(value));
                    // Other property types always get internal text: the operator name is passed
                    // into efk and the value is escaped.
                    internalRule = string.Format(ResourceStrings.efk(), logicalOperator, propertyInfo.PropertyInternalName, operatorName, StringExtensions.FormatEscaped(value));
                }

                entry = new RuleEntry(displayRule, internalRule);
                entry.SubRule = subRule;
            }
            catch (System.Exception ex)
            {
                // On an exception the entry stays null; BuildKeywordQuery removes such entries
                // before rebuilding the rules.
                Diagnostics2.LogHost.GetActiveLogWriter().WriteError(new System.Guid(), ResourceStrings.efz(), ResourceStrings.ega(), ex.Message);
            }

            return entry;
        }
    }
}
