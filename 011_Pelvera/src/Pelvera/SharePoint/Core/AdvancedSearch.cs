/*
 * Turns the fields of an advanced-search form into query text in three syntaxes: a
 * FREETEXT/CONTAINS condition, a keyword expression built from string(), ANY() and NOT(), and a
 * relative `_api/search/query` REST URL. Each Prepare method first appends clauses for the keyword
 * fields of SearchRules. It then rebuilds `searchRulesSettings.Rules` in place from the property
 * collection through an AddFilter method, and folds those rules into a condition with a
 * PrepareInternalRule method. Last, it resolves the scope name with CheckScopeExists. Rule
 * building must come before rule folding, because the folding methods read only the rebuilt Rules
 * list. Failures are logged, not thrown, so callers get whatever text was built before the
 * failure, plus the last problem in errorMessage.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

using System.Collections;
using LogFileWriter;
using Pelvera.SharePoint.Core.Extensions;


namespace Pelvera.SharePoint.Core
{
    #region "Advanced Search"
    /// <summary>
    /// Advanced Search
    /// </summary>
    public class AdvancedSearch
    {
        /// <summary>
        /// Builds a FREETEXT/CONTAINS condition, joining each non-empty part with " And ".
        /// AllKeywords becomes FREETEXT and ExactPhrase becomes contains. AnyKeyword becomes OR-ed
        /// contains clauses, and NoneOfTheseWords becomes NOT FREETEXT. Property rules and the
        /// scope come last. errorMessage is set only by the rule and scope checks and is never
        /// cleared here.
        /// </summary>
        public static string PrepareSearchQuery(SearchRules searchRulesSettings, List<ManagedProperty> managedProperties, ref string errorMessage, List<Scope> scopes, List<PropertyCollection> propertyCollection)
        {
            StringBuilder returnQueryText = new StringBuilder();
            // Matches text wrapped in doubled apostrophes, such as ''red car'', so a quoted phrase
            // inside AnyKeyword is kept as one term instead of being split at its spaces.
            Regex exactPhraseRegex = new Regex("''[^''\r\n]*''");

            try
            {
                // Every clause checks whether the builder already holds text, so the first clause
                // gets no leading " And " and each later one gets exactly one.
                if (!string.IsNullOrEmpty(searchRulesSettings.AllKeywords))
                {
                    if (!string.IsNullOrEmpty(returnQueryText.ToString()))
                    {
                        returnQueryText.Append(" And ");
                    }
                    returnQueryText.Append("FREETEXT(DefaultProperties," + searchRulesSettings.AllKeywords.Quoted() + ")");
                }
                if (!string.IsNullOrEmpty(searchRulesSettings.ExactPhrase))
                {
                    if (!string.IsNullOrEmpty(returnQueryText.ToString()))
                    {
                        returnQueryText.Append(" And ");
                    }
                     // The phrase is passed through DoubleQuoted and then Quoted before it goes
                     // into contains(), so the whole phrase is searched as one unit rather than as
                     // separate words.
                     returnQueryText.Append("contains(" + searchRulesSettings.ExactPhrase.DoubleQuoted().Quoted() + ")");
                }
                if (!string.IsNullOrEmpty(searchRulesSettings.AnyKeyword))
                {
                    // workString starts as the raw AnyKeyword text and is whittled down: quoted
                    // phrases are removed once they have been emitted, and only the loose words
                    // that remain are split at spaces.
                    string workString = searchRulesSettings.AnyKeyword;

                    // Computed once, before any AnyKeyword clause is written, so only the first
                    // clause of this group is joined to earlier clauses; later terms inside the
                    // group are joined with " or ".
                    string _andOr = returnQueryText.Length > 0 ? " And " : " ";

                    StringBuilder anyKeywords = new StringBuilder();
                    // The match values keep their surrounding doubled apostrophes, so they are
                    // written into contains('...') with those apostrophes still in place.
                    MatchCollection ms = exactPhraseRegex.Matches(workString);
                    // A single phrase is written bare. Two or more phrases are wrapped in one pair
                    // of parentheses and joined with " or ", which keeps them together as a single
                    // OR group.
                    if (ms.Count == 1)
                    {
                        anyKeywords.AppendFormat("{0} contains('{1}')", _andOr, ms[0].ToString());
                        workString = workString.Replace(ms[0].ToString(), string.Empty);
                    }
                    else if (ms.Count > 1)
                    {
                        anyKeywords.AppendFormat("{0}(", _andOr);
                        for (int iRuleCounter = 0; iRuleCounter <= ms.Count - 1; iRuleCounter++)
                        {
                            anyKeywords.AppendFormat("{0}contains('{1}')", (iRuleCounter > 0) ? " or " : string.Empty, ms[iRuleCounter].ToString());
                            workString = workString.Replace(ms[iRuleCounter].ToString(), string.Empty);
                        }
                        anyKeywords.Append(")");
                    }
                    // Doubling single quotes stops an apostrophe in a loose word, as in o'clock,
                    // from ending the contains('...') literal early. This runs only after the
                    // phrase matches are removed, so their delimiters are left alone.
                    workString = workString.Replace("'", "''");
                    // Words separated by spaces each get their own contains() clause. Text with no
                    // space is treated as one term in the else branch.
                    if (workString.Contains(" "))
                    {
                        string[] tempStrArray = workString.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                        // RemoveEmptyEntries drops the empty pieces left by repeated spaces or by
                        // removed phrases, so the token count can be smaller than the number of
                        // spaces suggests.
                        switch (tempStrArray.Length)
                        {
                            case 0:
                                if (!string.IsNullOrEmpty(workString))
                                {
                                    anyKeywords.AppendFormat("{0}contains('{1}')", _andOr, workString);
                                }
                                break;
                            case 1:
                                if (string.IsNullOrEmpty(anyKeywords.ToString()))
                                {
                                    anyKeywords.AppendFormat("{0} contains('{1}')", _andOr, tempStrArray[0]);
                                }
                                else
                                {
                                    anyKeywords.AppendFormat(" or contains('{0}')", tempStrArray[0]);
                                }
                                break;
                            // Example: AnyKeyword "cat dog" with no earlier clauses gives tokens
                            // [cat, dog]. Because anyKeywords is still empty, no " or " is added,
                            // and the loop writes contains('cat') or contains('dog').
                            default:
                                if (!string.IsNullOrEmpty(anyKeywords.ToString()))
                                {
                                    anyKeywords.AppendFormat(" or ");
                                }
                                for (int iCounter = 0; iCounter <= tempStrArray.Length - 1; iCounter++)
                                {
                                    anyKeywords.AppendFormat("{0}contains('{1}')", (iCounter > 0) ? " or " : string.Empty, tempStrArray[iCounter].ToString());
                                }
                                break;
                        }
                    }
                    else
                    {
                        // workString is empty here when the whole input was one quoted phrase, so
                        // no extra clause is added after the phrase clause.
                        if (!string.IsNullOrEmpty(workString))
                        {
                            anyKeywords.AppendFormat("{0}contains('{1}')", _andOr, workString);
                        }
                    }
                    returnQueryText.Append(anyKeywords.ToString());
                }
                // NOT wraps a FREETEXT over DefaultProperties, so documents that match any of the
                // excluded words in that property set are filtered out.
                if (!string.IsNullOrEmpty(searchRulesSettings.NoneOfTheseWords))
                {
                    if (!string.IsNullOrEmpty(returnQueryText.ToString()))
                    {
                        returnQueryText.Append(" And ");
                    }
                    returnQueryText.Append(" NOT ( FREETEXT(DefaultProperties,"+ searchRulesSettings.NoneOfTheseWords.Quoted() +"))");
                }
                


                // The count of the existing Rules only decides whether rules are processed. The
                // rules actually used are rebuilt from propertyCollection just below.
                if (searchRulesSettings.Rules.Count > 0)
                {
                    List<RuleInfo> rules = new List<RuleInfo>();
                    // rulecount is 1-based, and AddFilterForSharePoint drops the And/Or prefix
                    // when the count is 1, so the first rule never starts with a dangling
                    // connector.
                    int rulecount = 1;

                    foreach (var property in propertyCollection)
                    {
                        rules.Add(AdvancedSearch.AddFilterForSharePoint(property.locgicalOpertor, property.propertyInfo, property.value, property.operatorName, rulecount));
                        rulecount++;
                    }
                    // AddFilterForSharePoint returns null when building a rule throws (for
                    // example, on an unparsable date), so those entries are dropped here.
                    rules.RemoveAll(item => item == null);
                    // Rules are replaced only when at least one rebuilt rule survives. If every
                    // rule failed, the existing Rules are kept and folded instead.
                    if (rules.Count > 0)
                    {
                        // Mutates the caller's SearchRules in place. Each RuleInfo is copied into
                        // a new Rules entry, and its SubRuleInfo, if present, is copied into a new
                        // SubRules entry.
                        searchRulesSettings.Rules.Clear();
                        foreach (var item in rules)
                        {
                            Rules rule = new Rules(item.DisplayRule, item.InternalRule);
                            if (item.SubRule != null)
                                rule.subRules = new SubRules(item.SubRule.DisplayName, item.SubRule.InternalName, item.SubRule.RuleOperator, item.SubRule.Value, item.SubRule.Type, item.SubRule.Relation);
                            searchRulesSettings.Rules.Add(rule);
                        }
                    }


                    if (!string.IsNullOrEmpty(returnQueryText.ToString()))
                    {
                        returnQueryText.Append(" And ");
                    }
                    // Appended after " And " even when the returned condition is empty, for
                    // example when every rule failed the managed-property checks.
                    string condition = PrepareInternalRuleForUserDefinedProperty(searchRulesSettings, managedProperties, ref errorMessage);
                    returnQueryText.Append(condition);
                }

               

                // An unknown scope name sets errorMessage and leaves the scope clause out. The
                // rest of the query is still returned.
                if (!string.IsNullOrEmpty(searchRulesSettings.Scope))
                {
                    string ID = string.Empty;
                    if (CheckScopeExists(scopes, ref errorMessage, searchRulesSettings.Scope, ref ID))
                    {
                        returnQueryText.Append((returnQueryText.Length > 0 ? " And (" : "(") + "Scope".DoubleQuoted() + " = " + searchRulesSettings.Scope.DoubleQuoted() + ")");
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged. The partially built query below is still
                // returned, and the caller is not told that an exception happened.
                LogWriter.GetInstance().WriteError(Guid.Empty, "AdvancedSearch", "PrepareSearchQuery", new string[] { ex.Message });
            }
            return returnQueryText.ToString();
        }

        /// <summary>
        /// Builds a keyword expression whose parts are joined with " AND ". The property rules do
        /// not go into the returned text; they go out through refinementQuery as a separate, nested
        /// filter string.
        /// </summary>
        public static string PrepareFASTSearchQuery(SearchRules searchRulesSettings, List<ManagedProperty> managedProperties, List<Scope> scopes, ref string errorMessage, ref string refinementQuery, List<PropertyCollection> propertyCollection)
        {
            StringBuilder returnQueryText = new StringBuilder();

            try
            {
                StringBuilder propertyRules = new StringBuilder();

                if (!string.IsNullOrEmpty(searchRulesSettings.AllKeywords))
                {
                    // Example: AllKeywords "red car" gives string(''red car'', Mode=''AND''),
                    // asking for all of the words.
                    propertyRules.AppendFormat("string(''{0}'', Mode=''AND'')", searchRulesSettings.AllKeywords);
                }
                if (!string.IsNullOrEmpty(searchRulesSettings.ExactPhrase))
                {
                    if (!string.IsNullOrEmpty(propertyRules.ToString()))
                    {
                        propertyRules.AppendFormat(" AND {0}", searchRulesSettings.ExactPhrase.DoubleQuoted());
                    }
                    else
                    {
                        propertyRules.Append(searchRulesSettings.ExactPhrase.DoubleQuoted());
                    }
                }
                if (!string.IsNullOrEmpty(searchRulesSettings.AnyKeyword))
                {
                    string workString = searchRulesSettings.AnyKeyword;

                    if (!string.IsNullOrEmpty(propertyRules.ToString()))
                    {
                        propertyRules.AppendFormat(" AND ");
                         // Spaces become commas for ANY(). Example: "cat dog" gives ANY(cat,dog).
                         // Quoted phrases are not treated specially here, unlike in the other two
                         // builders.
                         propertyRules.AppendFormat("ANY({0})",workString.Replace(' ', ','));
                    }
                    else
                    {
                        propertyRules.AppendFormat("ANY({0})", workString.Replace(' ', ','));
                    }
                }
                if (!string.IsNullOrEmpty(searchRulesSettings.NoneOfTheseWords))
                {
                    if (!string.IsNullOrEmpty(propertyRules.ToString()))
                    {
                        propertyRules.AppendFormat(" AND NOT({0})", searchRulesSettings.NoneOfTheseWords);
                    }
                    else
                    {
                        propertyRules.AppendFormat("NOT({0})", searchRulesSettings.NoneOfTheseWords);
                    }
                }
                // Limits results to the current web by adding a path restriction on WebUrl, but
                // only when the scope level is CurrentSiteAndSubSite.
                if (searchRulesSettings.searchScopeLevel == ScopeLevel.CurrentSiteAndSubSite)
                {
                    propertyRules.AppendFormat("{0}path:''{1}''", propertyRules.Length > 0 ? " AND " : string.Empty, searchRulesSettings.WebUrl);
                }
                returnQueryText.AppendFormat("{0}", propertyRules.ToString());

                // The rule handling here matches PrepareSearchQuery except that it uses the 2013
                // rule syntax and sends the folded result to refinementQuery instead of the query
                // text.
                if (searchRulesSettings.Rules.Count > 0)
                {
                    List<RuleInfo> rules = new List<RuleInfo>();
                    int rulecount = 1;

                    foreach (var property in propertyCollection)
                    {
                        rules.Add(AdvancedSearch.AddFilterForSharePoint2013(property.locgicalOpertor, property.propertyInfo, property.value, property.operatorName, rulecount));
                        rulecount++;
                    }
                    rules.RemoveAll(item => item == null);
                    if (rules.Count > 0)
                    {

                        searchRulesSettings.Rules.Clear();
                        foreach (var item in rules)
                        {
                            Rules rule = new Rules(item.DisplayRule, item.InternalRule);
                            if (item.SubRule != null)
                                rule.subRules = new SubRules(item.SubRule.DisplayName, item.SubRule.InternalName, item.SubRule.RuleOperator, item.SubRule.Value, item.SubRule.Type, item.SubRule.Relation);
                            searchRulesSettings.Rules.Add(rule);
                        }
                    }

                    refinementQuery = AdvancedSearch.PrepareInternalRuleForSharePoint2013(searchRulesSettings, managedProperties, ref errorMessage);
                }




                if (!string.IsNullOrEmpty(searchRulesSettings.Scope))
                {
                    string ID = string.Empty;
                    if (CheckScopeExists(scopes, ref errorMessage, searchRulesSettings.Scope, ref ID))
                    {
                        // The scope is written as a sourceid filter using the ID found by
                        // CheckScopeExists, not the display name.
                        returnQueryText.AppendFormat(" AND sourceid:equals(''{0}'')", ID);
                    }
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteError(Guid.Empty, "AdvancedSearch", "PrepareFASTSearchQuery", new string[] { ex.Message });

            }
            return returnQueryText.ToString();
        }

        /// <summary>
        /// Builds a relative REST URL of the form `_api/search/query?querytext='...'` with an
        /// optional sourceID parameter. The keyword text is assembled as KQL, then escaped as a
        /// whole, and only then wrapped in quotes. Property rules go out separately through
        /// refinementQuery.
        /// </summary>
        public static string PrepareSearchQueryForSharePoint2013(SearchRules searchRulesSettings, List<ManagedProperty> managedProperties, List<Scope> scopes, ref string errorMessage, ref string refinementQuery, List<PropertyCollection> propertyCollection)
        {
            StringBuilder returnQueryText = new StringBuilder();
            Regex exactPhraseRegex = new Regex("''[^''\r\n]*''");

            try
            {
                // The opening quote of the querytext value is written here. Its closing quote is
                // added only after the KQL text is escaped.
                returnQueryText.Append("_api/search/query?querytext='");
                
                StringBuilder query = new StringBuilder();
                

                if (!string.IsNullOrEmpty(searchRulesSettings.AllKeywords))
                {
                    // All-keywords text is wrapped in parentheses so its implicit AND cannot bind
                    // with the operators that follow.
                    query.AppendFormat("({0})", searchRulesSettings.AllKeywords);
                }
                if (!string.IsNullOrEmpty(searchRulesSettings.ExactPhrase))
                {
                    if (!string.IsNullOrEmpty(query.ToString()))
                    {
                        query.AppendFormat(" AND {0}", searchRulesSettings.ExactPhrase.DoubleQuoted());
                    }
                    else
                    {
                        query.Append(searchRulesSettings.ExactPhrase.DoubleQuoted());
                    }
                }
                if (!string.IsNullOrEmpty(searchRulesSettings.AnyKeyword))
                {
                    string workString = searchRulesSettings.AnyKeyword;

                    StringBuilder anyKeywords = new StringBuilder();
                    // Quoted phrases are pulled out first, so their spaces do not split them into
                    // separate prefix terms.
                    MatchCollection ms = exactPhraseRegex.Matches(workString);
                    // The parenthesis opened here is left open on purpose. The closing code after
                    // the switch, or after the no-space branch, appends the matching ")".
                    if (ms.Count == 1)
                    {
                        anyKeywords.AppendFormat("({0}", ms[0].ToString());
                        workString = workString.Replace(ms[0].ToString(), string.Empty);
                    }
                    else if (ms.Count > 1)
                    {
                        // Several phrases share one opening parenthesis and are joined with " OR
                        // "; the same later code closes it.
                        anyKeywords.AppendFormat("(");
                        for (int iRuleCounter = 0; iRuleCounter <= ms.Count - 1; iRuleCounter++)
                        {
                            anyKeywords.AppendFormat("{0} {1}", (iRuleCounter > 0) ? " OR " : string.Empty, ms[iRuleCounter].ToString());
                            workString = workString.Replace(ms[iRuleCounter].ToString(), string.Empty);
                        }
                    }
                    // Loose words are written as prefix terms ending in *, so "cat" also matches
                    // "cats".
                    if (workString.Contains(" "))
                    {
                        string[] tempStrArray = workString.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                        switch (tempStrArray.Length)
                        {
                            case 0:
                                break;
                            case 1:
                                if (string.IsNullOrEmpty(anyKeywords.ToString()))
                                {
                                    anyKeywords.AppendFormat("{0}", tempStrArray[0]);
                                }
                                else
                                {
                                    anyKeywords.AppendFormat(" OR {0}", tempStrArray[0]);
                                }
                                break;
                            // Example: "cat dog" with no phrases and an empty query gives
                            // (''cat*'' OR ''dog*''). The "(" comes from here, and the ")" is
                            // added by the append below.
                            default:
                                if (string.IsNullOrEmpty(anyKeywords.ToString()))
                                {
                                    anyKeywords.AppendFormat("(");
                                }
                                else
                                {
                                    anyKeywords.AppendFormat(" OR ");
                                }
                                for (int iCounter = 0; iCounter <= tempStrArray.Length - 1; iCounter++)
                                {
                                    anyKeywords.AppendFormat("{0}''{1}*''", (iCounter > 0) ? " OR " : string.Empty, tempStrArray[iCounter].ToString());
                                }
                                break;
                        }
                        // With earlier text, the group is written as " AND (group)" plus the extra
                        // ")". With an empty query, the group is followed by only that ")".
                        if (!string.IsNullOrEmpty(query.ToString()))
                        {
                            query.AppendFormat(" AND ({0}))", anyKeywords.ToString());
                        }
                        else
                        {
                            query.Append(anyKeywords.ToString() + ")");
                        }
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(workString))
                        {
                            // Example: "cat" with an empty query gives "(cat*" here, and the
                            // append below closes it to "(cat*)". With an earlier "(red)", the
                            // result is "(red) AND (cat*)".
                            anyKeywords.AppendFormat("({0}*",workString);
                        }
                        if (!string.IsNullOrEmpty(query.ToString()))
                        {
                            query.AppendFormat(" AND {0})", anyKeywords.ToString());
                        }
                        else
                        {
                            query.AppendFormat("{0})", anyKeywords.ToString());
                        }
                    }
                }
                if (!string.IsNullOrEmpty(searchRulesSettings.NoneOfTheseWords))
                {
                    if (!string.IsNullOrEmpty(query.ToString()))
                    {
                        query.AppendFormat(" AND NOT({0})", searchRulesSettings.NoneOfTheseWords);
                    }
                    else
                    {
                        query.AppendFormat("NOT({0})", searchRulesSettings.NoneOfTheseWords);
                    }
                }
                // The +path restriction is appended with no space before it, right after the
                // previous term.
                if (searchRulesSettings.searchScopeLevel == ScopeLevel.CurrentSiteAndSubSite)
                {
                    query.AppendFormat("+path:{0}", searchRulesSettings.WebUrl);
                }
                // The whole KQL string is escaped as one value, so spaces, parentheses, quotes and
                // * become percent escapes. The URL prefix and the quote closing the value are
                // added outside the escape.
                returnQueryText.AppendFormat("{0}'", Uri.EscapeDataString(query.ToString()));

                // Rebuilds Rules from propertyCollection the same way as the other builders. The
                // folded result goes to refinementQuery and is not part of the URL.
                if (searchRulesSettings.Rules.Count > 0)
                {
                    List<RuleInfo> rules = new List<RuleInfo>();
                    int rulecount = 1;

                    foreach (var property in propertyCollection)
                    {
                        rules.Add(AdvancedSearch.AddFilterForSharePoint2013(property.locgicalOpertor, property.propertyInfo, property.value, property.operatorName, rulecount));
                        rulecount++;
                    }
                    rules.RemoveAll(item => item == null);
                    if (rules.Count > 0)
                    {

                        searchRulesSettings.Rules.Clear();
                        foreach (var item in rules)
                        {
                            Rules rule = new Rules(item.DisplayRule, item.InternalRule);
                            if (item.SubRule != null)
                                rule.subRules = new SubRules(item.SubRule.DisplayName, item.SubRule.InternalName, item.SubRule.RuleOperator, item.SubRule.Value, item.SubRule.Type, item.SubRule.Relation);
                            searchRulesSettings.Rules.Add(rule);
                        }
                    }

                    refinementQuery = AdvancedSearch.PrepareInternalRuleForSharePoint2013(searchRulesSettings, managedProperties, ref errorMessage);
                }



                if (!string.IsNullOrEmpty(searchRulesSettings.Scope))
                {
                    string ID=string.Empty;
                    if (CheckScopeExists(scopes, ref errorMessage, searchRulesSettings.Scope, ref ID))
                    {
                        // The resolved scope ID is added as a separate sourceID query-string
                        // parameter after the closing quote of querytext.
                        returnQueryText.AppendFormat("&sourceID='{0}'", ID);
                    }
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteError(Guid.Empty, "AdvancedSearch", "PrepareSearchQueryForSharePoint2013", new string[] { ex.Message });
            }
            // Written after the try/catch, so the final URL is logged even when an exception cut
            // the building short.
            LogWriter.GetInstance().WriteLine(Guid.Empty, "AdvancedSearch", "PrepareSearchQueryForSharePoint2013", new string[] { returnQueryText.ToString() });
            return returnQueryText.ToString();
        }

        /// <summary>
        /// Folds the rules, in list order, into one nested expression. A rule whose internal text
        /// starts with "AND" or "OR" wraps everything built so far together with itself. Other
        /// rules are appended directly, so an untagged rule after the first is joined to the
        /// previous text with no separator.
        /// </summary>
        public static string PrepareInternalRuleForSharePoint2013(SearchRules searchRulesSettings, List<ManagedProperty> managedProperties, ref string errorMessage)
        {
            StringBuilder query = new StringBuilder();
            try
            {
                foreach (Rules rule in searchRulesSettings.Rules)
                {
                    // The AND or OR tag comes from the logical-operator prefix that
                    // AddFilterForSharePoint2013 writes in front of every rule after the first.
                    // The tag is stripped by Substring before nesting.
                    if (rule.InternalRule.StartsWith("AND"))
                    {
                        // Puts the accumulated expression first and the new rule second. Example:
                        // "Title:a*" then "ANDSize:range(min,10)" gives
                        // AND(Title:a*,Size:range(min,10)).
                        string test = string.Format("AND({1},{0})", rule.InternalRule.Substring(3), query.ToString());
                        query.Clear();
                        query.Append(test);
                    }
                    else if (rule.InternalRule.StartsWith("OR"))
                    {
                        // The argument order is the reverse of the AND case: the new rule comes
                        // first. Example: after the AND above, "ORAuthor:b*" gives
                        // OR(Author:b*,AND(Title:a*,Size:range(min,10))).
                        string test = string.Format("OR({0},{1})", rule.InternalRule.Substring(2), query.ToString());
                        query.Clear();
                        query.Append(test);
                    }
                    else
                    {
                        // Usually only the first rule lands here, because it has no tag. It
                        // becomes the seed that later AND/OR rules wrap.
                        query.Append(rule.InternalRule);
                    }
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteError(Guid.Empty, "Advanced Search", "PrepareInternalRuleForUserDefinedColumn", new string[] { ex.Message });
            }

            return query.ToString();
        }

        /// <summary>
        /// Turns one UI filter (property, operator, value) into a RuleInfo that holds a display
        /// string and a KQL-style restriction, prefixed with strAndOr unless this is the first
        /// rule. Returns null when anything throws, for example when a DateTime value cannot be
        /// parsed; callers remove the nulls.
        /// </summary>
        public static RuleInfo AddFilterForSharePoint2013(string strAndOr, PropertyInfo propertyInfo, string value, string operatorValue, int count)
        {
            string internalRule = string.Empty;
            RuleInfo rule = null;
            SubRuleInfo subRule = null;
            try
            {
                // The first rule (count 1) gets no logical prefix. Later rules carry strAndOr at
                // the very start, which PrepareInternalRuleForSharePoint2013 reads as its nesting
                // tag.
                strAndOr = (count > 1) ? strAndOr : "";
                // A SubRuleInfo is attached only for user-defined fields that have an internal
                // name. PrepareInternalRuleForUserDefinedProperty uses it later to check the field
                // against the managed properties.
                if (propertyInfo.PropertyFrom == PropertyComeFrom.UserDefinedFields)
                {
                    subRule = null;
                    if (!string.IsNullOrEmpty(propertyInfo.PropertyInternalName))
                    {
                        subRule = new SubRuleInfo(propertyInfo.PropertyDisplayName, propertyInfo.PropertyInternalName, operatorValue, value, propertyInfo.PropertyType, strAndOr);
                    }
                }

                // The text operators are tested before the property type, so Like, Contains and
                // Does not contain produce prefix matches whatever the field's data type is.
                if (operatorValue == "Like")
                {
                    internalRule = string.Format("{0}{1}:{2}*", strAndOr, propertyInfo.PropertyInternalName, value);
                }
                else if (operatorValue == "Contains")
                {
                    internalRule = string.Format("{0}{1}:{2}*", strAndOr, propertyInfo.PropertyInternalName, value);
                }
                else if (operatorValue == "Does not contain")
                {
                    internalRule = string.Format("{0}{1}:NOT({2}*)", strAndOr, propertyInfo.PropertyInternalName, value);
                }
                else if (propertyInfo.PropertyType == "Number")
                {
                    
                    // Strict and inclusive comparisons map to the same open-ended range. Example:
                    // prefix "AND", property Size, ">=" with "10" gives ANDSize:range(10,max), and
                    // ">" gives the same text.
                    if (operatorValue == "<=" || operatorValue == "<")
                    {
                        internalRule = string.Format("{0}{1}:range(min,{2})", strAndOr, propertyInfo.PropertyInternalName, value);
                    }
                    else if (operatorValue == ">=" || operatorValue == ">")
                    {
                        internalRule = string.Format("{0}{1}:range({2},max)", strAndOr, propertyInfo.PropertyInternalName, value);
                    }
                    else if (operatorValue == "!=")
                    {
                        internalRule = string.Format("{0}{1}:NOT({2})", strAndOr, propertyInfo.PropertyInternalName, value);
                    }
                    else
                    {
                        internalRule = string.Format("{0}{1}:{2}", strAndOr, propertyInfo.PropertyInternalName, value);
                    }
                }
                else if (propertyInfo.PropertyType == "DateTime")
                {
                    string ruleCondition = string.Empty;
                    // The value is parsed with Convert.ToDateTime and written as year-month-day
                    // with hyphens. A value that cannot be parsed throws, and the method then
                    // returns null.
                    string selectedDateValue = string.Format(Convert.ToDateTime(value).ToString("yyyy-MM-dd"));
                    switch (operatorValue)
                    {
                        case "=":
                            ruleCondition = string.Format("{0}:{1}", propertyInfo.PropertyInternalName, selectedDateValue);
                            break;
                        case "<=":
                        case "<":
                            ruleCondition = string.Format("{0}:range(min,{1})", propertyInfo.PropertyInternalName, selectedDateValue);
                            break;
                        case ">=":
                        case ">":
                            ruleCondition = string.Format("{0}:range({1},max)", propertyInfo.PropertyInternalName, selectedDateValue);
                            break;
                        case "!=":
                            ruleCondition = string.Format("{0}:NOT({1})", propertyInfo.PropertyInternalName, selectedDateValue);
                            break;
                    }
                    // An operator outside the switch leaves ruleCondition empty, so internalRule
                    // stays empty and the rule has a display text but no restriction.
                    if (!string.Empty.Equals(ruleCondition))
                    {
                        internalRule = string.Format("{0}{1}", strAndOr, ruleCondition);
                    }
                }
                else
                {
                    // Text fields: = becomes an exact equals() match. != and Does not contain both
                    // become NOT(value). Any other operator leaves internalRule empty.
                    switch (operatorValue)
                    {
                        case "=":
                            internalRule = string.Format("{0}{1}:equals({2})", strAndOr, propertyInfo.PropertyInternalName, value);
                            break;
                        case "Contains":
                            internalRule = string.Format("{0}{1}:{2}*", strAndOr, propertyInfo.PropertyInternalName, value);
                            break;
                        case "!=":
                        case "Does not contain":
                            internalRule = string.Format("{0}{1}:NOT({2})", strAndOr, propertyInfo.PropertyInternalName, value);
                            break;
                    }
                }
                // The display text is built from the display name, the operator and the value
                // passed through Quoted, so it reads the way the user entered the filter rather
                // than in KQL.
                rule = new RuleInfo(string.Format("{0}[{1}] {2} {3}", strAndOr, propertyInfo.PropertyDisplayName, operatorValue, value.Quoted()), internalRule);
                rule.SubRule = subRule;
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteError(Guid.Empty, "AdvancedSearch", "AddFilterForSharePoint2013", new string[] { ex.Message });
            }
            return rule;
        }

        /// <summary>
        /// Joins the internal rules into one space-separated string. A rule that has subRules is
        /// checked against the managed properties first: it is kept only if a property with the
        /// same name (ignoring case) exists and its data type is compatible. Rules without subRules
        /// are always kept.
        /// </summary>
        public static string PrepareInternalRuleForUserDefinedProperty(SearchRules searchRulesSettings, List<ManagedProperty> managedProperties, ref string errorMessage)
        {
            StringBuilder query = new StringBuilder();
            bool flag = false;
            try
            {
                foreach (Rules rule in searchRulesSettings.Rules)
                {
                    // errorMessage keeps only the last problem found, because each failing rule
                    // overwrites it. Rules that fail are left out silently.
                    if (rule.subRules != null)
                    {
                        flag = false;
                        // flag is reset for every rule, so a match found for an earlier rule
                        // cannot hide a missing property for this one.
                        foreach (ManagedProperty managedProperty in managedProperties)
                        {
                            // The subrule's display name, not its internal name, is compared with
                            // the managed property name, using a culture-invariant,
                            // case-insensitive comparison.
                            if (string.Compare(rule.subRules.DisplayName, managedProperty._propertyName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            {
                                flag = true;
                                if (IsValidDataType(rule.subRules.type, managedProperty._type.ToString()))
                                {
                                    query.Append(rule.InternalRule + " ");
                                    break;
                                }
                                else
                                {
                                    // The first property whose name matches decides the result.
                                    // The loop stops there, and later properties with the same
                                    // name are not checked.
                                    errorMessage = "DataType mismatch";
                                    break;
                                }
                            }
                        }
                        // flag stays false only when no managed property name matched at all. A
                        // type mismatch already set its own message and set flag to true.
                        if (!flag)
                        {
                            errorMessage = "Specified property '" + rule.subRules.DisplayName + "' does not exist in Shared Service Provider";
                        }
                    }
                    else
                    {
                        // Each kept rule is followed by a space, so the result ends with a
                        // trailing space whenever at least one rule is kept.
                        query.Append(rule.InternalRule + " ");
                    }
                        
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteError(Guid.Empty, "AdvancedSearch", "PrepareInternalRuleForUserDefinedColumn", new string[] { ex.Message });
            }

            return query.ToString();
        }

        /// <summary>
        /// Looks up a scope by display name, ignoring case. On success it writes the first match's
        /// _id into scopeID and returns true. When nothing matches, it sets errorMessage, leaves
        /// scopeID unchanged and returns false.
        /// </summary>
        public static bool CheckScopeExists(List<Scope> scopes, ref string errorMessage, string scopeName, ref string scopeID)
        {
            bool flag = false;
            try
            {
                // The Where query is lazy, so it runs once for Count() and again for First().
                // Passing a null scopes list throws inside the try block, which logs it and
                // returns false.
                IEnumerable<Scope> k = scopes.Cast<Scope>().Where(currentScope => string.Equals(currentScope._displayName, scopeName, StringComparison.InvariantCultureIgnoreCase));
                if (k.Count() == 0)
                {
                    errorMessage = "Specified scope '" + scopeName + "' does not exists";
                }
                else
                {
                    // When several scopes share a display name that differs only in case, the
                    // first one in list order wins.
                    scopeID = k.First()._id;
                    flag = true;
                }
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteError(Guid.Empty, "Advanced Search", "CheckScopeExists", new string[] { ex.Message });
            }
            return flag;
        }

        /// <summary>
        /// Checks whether a filter's declared type name fits a managed property's .NET type name.
        /// Text needs System.String, Boolean needs System.Boolean, DateTime needs System.DateTime,
        /// and Number accepts System.Int64 or System.Double.
        /// </summary>
        public static bool IsValidDataType(string specifiedType, string propertyType)
        {
            bool flag = false;
            // Any other declared type returns false. So does a Number backed by a type outside the
            // two above, for example System.Int32.
            switch (specifiedType)
            {
                case "Text":
                    if (propertyType == "System.String")
                        flag = true;
                    break;
                case "Boolean":
                    if (propertyType == typeof(System.Boolean).ToString())
                        flag = true;
                    break;
                case "DateTime":
                    if (propertyType == typeof(System.DateTime).ToString())
                        flag = true;
                    break;
                case "Number":
                    if (propertyType == typeof(System.Int64).ToString() || propertyType == typeof(System.Double).ToString())
                        flag = true;
                    break;
            }
            return flag;
        }


        /// <summary>
        /// Builds a SQL-style rule (Like, Contains, comparisons) and its display text for the
        /// FREETEXT/CONTAINS builder. Like, Contains and Does not contain are handled first. After
        /// that the property type chooses between numeric, date and plain quoted comparisons. It
        /// returns null if anything throws.
        /// </summary>
        public static RuleInfo AddFilterForSharePoint(string strAndOr, PropertyInfo propertyInfo, string value, string operatorValue, int count)
        {

            string ruleCondition = string.Empty;
            string displayRule = string.Empty;
            RuleInfo rule = null;
            SubRuleInfo subRule = null;
            try
            {
                // As in the 2013 variant, the first rule drops its connector. Later rules start
                // with strAndOr written directly before the condition.
                strAndOr = (count > 1) ? strAndOr : "";
               

                if (propertyInfo.PropertyFrom == PropertyComeFrom.UserDefinedFields)
                {
                    subRule = null;
                    if (!string.IsNullOrEmpty(propertyInfo.PropertyInternalName))
                    {
                        subRule = new SubRuleInfo(propertyInfo.PropertyDisplayName, propertyInfo.PropertyInternalName, operatorValue, value, propertyInfo.PropertyType, strAndOr);
                    }
                }

                if (operatorValue == "Like")
                {
                    // Like uses the display name, not the internal name, and wraps the value in *
                    // on both sides before passing it through Quoted.
                    ruleCondition = strAndOr + " " + propertyInfo.PropertyDisplayName + " Like " + ("*" + value + "*").Quoted();
                    displayRule = strAndOr + "[ " + propertyInfo.ToString() + " ]" + operatorValue + " " + value.Quoted();
                }
                else if (operatorValue == "Contains")
                {
                    // A trailing * turns the value into a prefix match. It is then passed through
                    // DoubleQuoted and placed inside single quotes as the Contains argument.
                    ruleCondition = string.Format("{0}Contains({1},'{2}')", strAndOr, propertyInfo.PropertyInternalName, (value + "*").DoubleQuoted());
                    displayRule = string.Format("{0} [{1}] {2} {3}", strAndOr, propertyInfo.ToString(), operatorValue, (value).Quoted());
                }
                else if (operatorValue == "Does not contain")
                {
                    ruleCondition = string.Format("{0} NOT Contains({1},'{2}')", strAndOr, propertyInfo.PropertyInternalName, (value + "*").DoubleQuoted());
                    displayRule = string.Format("{0} [{1}] {2} {3}", strAndOr, propertyInfo.ToString(), operatorValue, (value).Quoted());
                }
                else if (propertyInfo.PropertyType == "Number")
                {
                    // The two less-than operators are written as NOT applied to a greater-than
                    // comparison. Every other numeric operator, = and != included, is written as
                    // is, with the value unquoted.
                    if (operatorValue == "<")
                    {
                        ruleCondition = string.Format("{0}NOT {1} > {2}", strAndOr, propertyInfo.PropertyInternalName, value);
                    }
                    else if (operatorValue == "<=")
                    {
                        ruleCondition = string.Format("{0}NOT {1} >= {2}", strAndOr, propertyInfo.PropertyInternalName, value);
                    }
                    else
                    {
                        ruleCondition = string.Format("{0} {1} {2} {3}", strAndOr, propertyInfo.PropertyInternalName, operatorValue, value);
                    }
                    displayRule = string.Format("{0}[{1}] {2} {3}", strAndOr, propertyInfo.ToString(), operatorValue, (value).Quoted());
                }
                else if (propertyInfo.PropertyType == "DateTime")
                {
                    displayRule = string.Format("{0}[{1}] {2} #{3}#", strAndOr, propertyInfo.ToString(), operatorValue, value);
                    string newruleCondition = string.Empty;
                    // The custom format uses '/', which .NET replaces with the current culture's
                    // date separator. The time-of-day bounds below are added as literal text.
                    string selectedDateValue = string.Format(Convert.ToDateTime(value).ToString("yyyy/MM/dd"));
                    switch (operatorValue)
                    {
                        case "=":
                            // Equality is written as a whole-day window: on or after the day's
                            // 00:00:00 and not after its 23:59:59. The != case negates that same
                            // window.
                            newruleCondition = string.Format("{0} >= '{1} 00:00:00' AND ( NOT ( {0} > '{1} 23:59:59' ) )", propertyInfo.PropertyInternalName, selectedDateValue);
                            break;
                        case "<=":
                            newruleCondition = string.Format(" NOT {0} >= '{1} 23:59:59'", propertyInfo.PropertyInternalName, selectedDateValue);
                            break;
                        case ">=":
                            newruleCondition = string.Format(" {0} >= '{1} 00:00:00'", propertyInfo.PropertyInternalName, selectedDateValue);
                            break;
                        case ">":
                            newruleCondition = string.Format(" {0} > '{1} 23:59:59'", propertyInfo.PropertyInternalName, selectedDateValue);
                            break;
                        case "<":
                            newruleCondition = string.Format(" NOT {0} > '{1} 00:00:00'", propertyInfo.PropertyInternalName, selectedDateValue);
                            break;
                        case "!=":
                            newruleCondition = string.Format(" NOT ( {0} >= '{1} 00:00:00' AND ( NOT ( {0} > '{1} 23:59:59' ) ) )", propertyInfo.PropertyInternalName, selectedDateValue);
                            break;
                    }
                    // Only recognised date operators produce a condition. It is wrapped in
                    // parentheses after the connector so the date conditions, which can hold AND,
                    // stay grouped.
                    if (!string.Empty.Equals(newruleCondition))
                    {
                        ruleCondition = string.Format("{0}({1})", strAndOr, newruleCondition);
                    }
                }
                else
                {
                    // For text and other types, the operator is copied as is and the value goes
                    // through Quoted in both the display text and the condition.
                    displayRule = string.Format("{0}[{1}] {2} {3}", strAndOr, propertyInfo.ToString(), operatorValue, value.Quoted());
                    ruleCondition = string.Format("{0} {1} {2} {3}", strAndOr, propertyInfo.PropertyInternalName, operatorValue, value.Quoted());
                }

                // If no branch set a condition (an unknown DateTime operator), the rule is still
                // returned with an empty condition, which
                // PrepareInternalRuleForUserDefinedProperty will append as a lone space.
                rule = new RuleInfo(displayRule, ruleCondition);
                rule.SubRule = subRule;
            }
            catch (Exception ex)
            {
                LogWriter.GetInstance().WriteError(Guid.Empty, "AdvancedSearch", "AddFilterForSharePoint", new string[] { ex.Message });
            }
            // rule is null when an exception was caught. PrepareSearchQuery removes such nulls
            // before rebuilding Rules.
            return rule;
        }
    }
    #endregion
}
