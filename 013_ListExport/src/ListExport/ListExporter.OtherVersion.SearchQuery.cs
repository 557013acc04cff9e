/*
 * Builds search query text from a set of search rules, sends it through one of several search
 * request types, and then records the total row count, the page count and the query text that
 * comes back. BuildQueryText fills the shared queryBuilder field. RunPrimarySearch and
 * RunSimpleSearch later read that field and wrap it with scope, path, result-type, enumeration and
 * sort parts, so BuildQueryText must run before either search. Rule text comes from
 * BuildPlainRules, which checks each rule's property against ruleItems through IsRuleTypeMatch and
 * leaves any failure text in scopeMessage. Each method logs its exceptions instead of throwing
 * them.
 */
using System.Data;
using System.Windows.Forms;
using Pelvera.Windows;
using Pelvera.SPListX;
using Pelvera.SharePoint.Remoting.UI;
using System;
using System.Linq;
using SearchRequests;

namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        /// <summary>
        /// Appends the sections in a fixed order: all keywords, exact phrase, any keyword, excluded
        /// words, rules, scope. For example, when only all keywords and excluded words are set, the
        /// result is the all-keywords group, then the AND operator, then the excluded-words group.
        /// </summary>
        private void BuildQueryText(SearchRules searchRules, string keyword)
        {
            // A new builder is created on every call, so query text from an earlier call is
            // discarded before any section is written.
            queryBuilder = new System.Text.StringBuilder();
            try
            {
                #region All_Keywords

                // The whole all-keywords text is escaped as one value and is not split into words.
                // Its group ends with a closing parenthesis.
                if (!string.IsNullOrEmpty(searchRules.AllKeywords))
                {
                    // Testing the builder's text before appending keeps a leading AND off the
                    // first section. The same test is repeated in the exact-phrase and
                    // excluded-words sections.
                    if (!string.IsNullOrEmpty(queryBuilder.ToString())) { queryBuilder.Append(ExportStrings.AndOperator()); }
                    queryBuilder.Append(ExportStrings.AllKeywordsPrefix());
                    queryBuilder.Append(FieldNameResolver.ValueFormatter.EscapeValue(searchRules.AllKeywords));
                    queryBuilder.Append(ExportStrings.CloseParenthesis());
                }
                #endregion

                #region Exact_Phrase

                if (!string.IsNullOrEmpty(searchRules.ExactPhrase))
                {
                    if (!string.IsNullOrEmpty(queryBuilder.ToString())) { queryBuilder.Append(ExportStrings.AndOperator()); }
                    queryBuilder.Append(ExportStrings.ExactPhrasePrefix());
                    // The exact phrase is formatted first, and the formatted result is then
                    // escaped. The all-keywords and excluded-words sections only escape their
                    // text.
                    queryBuilder.Append(FieldNameResolver.ValueFormatter.EscapeValue(FieldNameResolver.ValueFormatter.FormatValue(searchRules.ExactPhrase)));
                    queryBuilder.Append(ExportStrings.CloseParenthesis());
                }

                #endregion

                #region Any_Keyword

                // This section skips text made only of whitespace, where the other keyword
                // sections only skip null or empty text. Its words are written unescaped.
                if (!string.IsNullOrWhiteSpace(searchRules.AnyKeyword))
                {
                    string mesg = searchRules.AnyKeyword;

                    // The joiner is chosen once, before any keyword is written. It is the AND
                    // delimiter when earlier sections produced text, and the space string
                    // otherwise.
                    var delimiter = queryBuilder.Length > 0 ? ExportStrings.AndDelimiter() : ExportStrings.Space();
                    // When the text contains the space string, it is split on the ' ' character
                    // with empty entries dropped, so runs of spaces do not produce empty keywords.
                    // For example, splitting "red  blue" gives two keywords.
                    if (mesg.Contains(ExportStrings.Space()))
                    {
                        string[] keywords = mesg.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                        
                        int keywordCount = keywords.Length;
                        // A single keyword left after splitting is written the same way as unsplit
                        // text: with the shared joiner and no group.
                        if (keywordCount == 1)
                        {
                            queryBuilder.AppendFormat(ExportStrings.KeywordFormat(), delimiter, keywords[0]);
                        }
                        else if (keywordCount > 0)
                        {
                            // Several keywords open a group that is preceded by the joiner. Inside
                            // the group, the first keyword has no prefix and each later keyword
                            // gets the OR delimiter, and then the group is closed. For example,
                            // the words a, b and c give the group opening, then a, OR b, OR c,
                            // then the closing parenthesis.
                            queryBuilder.AppendFormat(ExportStrings.KeywordGroupFormat(), delimiter);
                            for (int index = 0; index <= keywordCount - 1; index++)
                            {
                                queryBuilder.AppendFormat(ExportStrings.KeywordFormat(), index > 0 ? ExportStrings.OrDelimiter() : string.Empty, keywords[index]);
                            }
                            queryBuilder.Append(ExportStrings.CloseParenthesis());
                        }
                    }
                    else
                    {
                        queryBuilder.AppendFormat(ExportStrings.KeywordFormat(), delimiter, mesg);
                    }
                }
                #endregion

                #region None_Of_These_Words

                // Excluded words, like all keywords, are escaped as a single value inside their
                // own parenthesised group.
                if (!string.IsNullOrEmpty(searchRules.NoneOfTheseWords))
                {
                    if (!string.IsNullOrEmpty(queryBuilder.ToString())) { queryBuilder.Append(ExportStrings.AndOperator()); }
                    queryBuilder.Append(ExportStrings.ExcludedWordsPrefix());
                    queryBuilder.Append(FieldNameResolver.ValueFormatter.EscapeValue(searchRules.NoneOfTheseWords));
                    queryBuilder.Append(ExportStrings.CloseParenthesis());
                }

                #endregion

                #region Internal_Rules

                // Rule text is built only when at least one rule exists. BuildPlainRules resets
                // scopeMessage and may set it again, so it must run before the check below reads
                // that field.
                if (searchRules.Rules.Count > 0)
                {
                    string plainRules = BuildPlainRules(searchRules);
                    // The AND joiner is added only when earlier text exists and every rule that
                    // names a property was matched. If any rule reported a missing property or a
                    // type mismatch, the rule text is appended with no joiner in front.
                    if (!string.IsNullOrEmpty(queryBuilder.ToString()) && string.IsNullOrEmpty(scopeMessage))
                    {
                        queryBuilder.Append(ExportStrings.AndOperator());
                    }
                    // Each rule in this text already carries the trailing space that
                    // BuildPlainRules adds after it.
                    queryBuilder.Append(plainRules == null ? "" : plainRules);
                }

                #endregion

                #region Search_Scope

                // The presence of a scope is tested on the rules' Scope, but MatchScope compares
                // scope names against the Scope in ExportSettings. The scope condition is appended
                // right after the earlier text, without the AND check that the other sections use.
                if (!string.IsNullOrEmpty(searchRules.Scope))
                {
                    if (MatchScope())
                    {
                        // This is reached only when MatchScope found a match and set matchedScope.
                        queryBuilder.Append(ExportStrings.ScopeConditionPrefix()); //scope Condition
                        queryBuilder.Append(FieldNameResolver.ValueFormatter.FormatValue(ExportStrings.ScopeKeyword()));
                        queryBuilder.Append(ExportStrings.ScopeValuePrefix());
                        // The matched display name is escaped into the condition, while the scope
                        // keyword before it is only formatted.
                        queryBuilder.Append(FieldNameResolver.ValueFormatter.EscapeValue(matchedScope));
                        queryBuilder.Append(ExportStrings.CloseParenthesis());
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // An exception stops the remaining sections. The text built so far stays in the
                // builder, and the search methods later use it as it is.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.SearchLogSource(), ExportStrings.BuildQueryTextFailed(), ex.Message);
            }
        }

        /// <summary>
        /// Scope display names are compared with the configured scope, ignoring case under the
        /// invariant culture. If an exception occurs, it is logged and the result reached so far is
        /// returned.
        /// </summary>
        private bool MatchScope()
        {
            bool hasValidScope = false;
            try
            {
                // The loop does not stop at a match, so when several items match, the last one
                // decides matchedScope.
                foreach (ScopeItem searchScope in scopeItems)
                {
                    if (string.Compare(searchScope.GetDisplayName(), ExportSettings.SearchRuleSettings.Scope, StringComparison.InvariantCultureIgnoreCase) == 0)
                    {
                        this.matchedScope = searchScope.GetDisplayName();
                        hasValidScope = true;
                    }
                }
                // With no match, scopeMessage names the configured scope in a not-found text. With
                // a match, scopeMessage keeps its earlier value.
                if (!hasValidScope)
                {
                    scopeMessage = ExportStrings.ScopeNotFoundPrefix() + ExportSettings.SearchRuleSettings.Scope + ExportStrings.ScopeNotFoundSuffix();
                }
            }
            catch (Exception ecp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.SearchLogSource(), ExportStrings.MatchScopeFailed(), ecp.Message);
            }

            return hasValidScope;
        }

        /// <summary>
        /// NOT and OR rules wrap all the text gathered before them, unlike BuildPlainRules, which
        /// only joins rule texts. Failures are written to responseText instead of scopeMessage, and
        /// a failing rule is left out of the result.
        /// </summary>
        public string BuildRuleExpression(SearchRules searchRules)
        {
            System.Text.StringBuilder internalRuleCondition = new System.Text.StringBuilder();
            // Here isParent becomes true once a property with the same name is found. This is the
            // opposite sense from BuildPlainRules.
            bool isParent = false;
            try
            {
                foreach (Rules rItem1 in searchRules.Rules)
                {
                    isParent = false;
                    if (rItem1.subRules != null)
                    {
                        foreach (SubRuleItem property in ruleItems)
                        {
                            // Names are compared ignoring case. The first property with a matching
                            // name decides the outcome whether its type matches or not, because
                            // both branches break out of the loop.
                            if (string.Compare(rItem1.subRules.DisplayName, property.GetName(), StringComparison.InvariantCultureIgnoreCase) == 0)
                            {
                                isParent = true;
                                if (IsRuleTypeMatch(rItem1.subRules.type, property.GetTypeName()))
                                {
                                    // Rules that name a property are appended with a trailing
                                    // space. Plain rules in the last branch are appended without
                                    // one.
                                    internalRuleCondition.Append(rItem1.InternalRule + ExportStrings.Space());
                                    break;
                                }
                                else
                                {
                                    // Each failure overwrites responseText, so only the last
                                    // failing rule's message remains.
                                    responseText = ExportStrings.RuleTypeMismatch();
                                    break;
                                }
                            }
                        }
                        if (!isParent)
                        {
                            responseText = ExportStrings.RulePropertyNotFoundPrefix() + rItem1.subRules.DisplayName + ExportStrings.PropertyNotFoundSuffix();
                        }

                    }
                    else if (rItem1.InternalRule.StartsWith(ExportStrings.NotRulePrefix()))
                    {
                        // A NOT rule drops its first five characters and is formatted together
                        // with the text gathered so far, which it then replaces. For example,
                        // after plain rules A and B, a NOT rule yields one string built from the
                        // rest of the NOT rule and "AB". Later rules are appended after that
                        // string.
                        string internalRule = string.Format(ExportStrings.NotRuleFormat(), rItem1.InternalRule.Substring(5), internalRuleCondition.ToString());
                        internalRuleCondition.Clear();
                        internalRuleCondition.Append(internalRule);
                    }
                    else if (rItem1.InternalRule.StartsWith(ExportStrings.OrRulePrefix()))
                    {

                        // An OR rule works the same way but drops its first four characters. A
                        // later NOT or OR rule therefore wraps this result again.
                        string optionalInternalRule = string.Format(ExportStrings.OrRuleFormat(), rItem1.InternalRule.Substring(4), internalRuleCondition.ToString());

                        internalRuleCondition.Clear();
                        internalRuleCondition.Append(optionalInternalRule);
                    }
                    else
                    {
                        internalRuleCondition.Append(rItem1.InternalRule);
                    }

                }
            }
            catch (Exception ecp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.RuleExpressionLogSource(), ExportStrings.BuildRuleExpressionFailed(), ecp.Message);
            }

            // After an exception, the text built up to the failing rule is returned.
            return internalRuleCondition.ToString();
        }

        /// <summary>
        /// Joins rule texts with the space string after each one and keeps NOT and OR rules as
        /// plain text. A rule that names a property is kept only if a property of that name exists
        /// and IsRuleTypeMatch accepts the pair. Otherwise the rule is dropped and scopeMessage
        /// describes the failure. Each failure overwrites scopeMessage, so only the last one
        /// remains.
        /// </summary>
        private string BuildPlainRules(SearchRules searchRules)
        {
            // Clearing scopeMessage first lets BuildQueryText tell from it whether this run found
            // a failure. This also removes any not-found text that an earlier MatchScope call left
            // there.
            scopeMessage = "";
            System.Text.StringBuilder internalRuleCondition = new System.Text.StringBuilder();
            // True here means "no matching property found yet". It is set again for each rule, and
            // to false once a property with the same name is seen.
            bool isParent = true;
            try
            {
                foreach (Rules rItem1 in searchRules.Rules)
                {
                    isParent = true;
                    if (rItem1.subRules != null)
                    {
                        foreach (SubRuleItem property in ruleItems)
                        {
                            // Names are compared ignoring case. The first matching property ends
                            // the search in both the match and the mismatch branch.
                            if (string.Compare(property.GetName(), rItem1.subRules.DisplayName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            {
                                isParent = false;
                                if (IsRuleTypeMatch(rItem1.subRules.type, property.GetTypeName()))
                                {
                                    internalRuleCondition.Append(rItem1.InternalRule + ExportStrings.Space());
                                    break;
                                }
                                else
                                {
                                    scopeMessage = ExportStrings.RuleTypeMismatch();
                                    break;
                                }
                            }
                        }
                        if (isParent)
                        {
                            scopeMessage = ExportStrings.PropertyNotFoundPrefix() + rItem1.subRules.DisplayName + ExportStrings.PropertyNotFoundSuffix();
                        }

                    }
                    else
                    {
                        // In this branch a rule with no property reference is kept, followed by
                        // the space string.
                        internalRuleCondition.Append(rItem1.InternalRule + ExportStrings.Space());
                    }
                }
            }
            catch (Exception ecp)
            {
                // After an exception, the rule text built so far is returned, and scopeMessage
                // holds the value it was last given.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExporterLogSource(), ExportStrings.BuildPlainRulesFailed(), ecp.Message);
            }

            return internalRuleCondition.ToString();
        }

        /// <summary>
        /// Passes each listed result type through unchanged, maps U_R_LSitesAndPeople to Items, and
        /// returns None for any value not listed. For example, Pictures gives Pictures, while an
        /// unlisted value gives None.
        /// </summary>
        private Pelvera.SharePoint.Remoting.Search.SearchResultType GetSearchResultType()
        {
            Pelvera.SharePoint.Remoting.Search.SearchResultType resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.None;
            try
            {
                switch (ExportSettings.SearchRuleSettings.SearchResultsType)
                {
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.Announcements:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Announcements;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.ContentTypes:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.ContentTypes;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.DataLinks:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.DataLinks;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.DescUpData:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.DescUpData;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.Document:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Document;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.Events:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Events;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.InventoryRes:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.InventoryRes;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.Link:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Link;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.Links:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Links;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.People:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.People;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.Pictures:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Pictures;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.PublishingImages:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.PublishingImages;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.PublishingPages:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.PublishingPages;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.RecentlyChangedItems:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.RecentlyChangedItems;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.RelevantRes:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.RelevantRes;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.Reports:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Reports;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.Items:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Items;
                        break;
                    // This is the only case whose result differs from its input.
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.U_R_LSitesAndPeople:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Items;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.Slides:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Slides;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.Videos1:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Videos1;
                        break;
                    case Pelvera.SharePoint.Remoting.Search.SearchResultType.Videos2:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Videos2;
                        break;
                    default:
                        resultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.None;
                        break;
                }

            }
            catch (Exception ecp)
            {
                // If reading the settings throws, the method returns the None it started with.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ExporterLogSource(), ExportStrings.SearchResultTypeFailed(), ecp.Message);

            }
            return resultType;
        }

        /// <summary>
        /// Sends the built query through the request type chosen by searchServiceType, then stores
        /// totalResults, responseText and pageCount taken from that request. When searchClient is
        /// null, no request is sent and these fields keep their earlier values. BuildQueryText must
        /// have filled queryBuilder before this runs.
        /// </summary>
        private void RunPrimarySearch(long total, long beginRow)
        {
            string whereCondition1 = string.Empty;
            try
            {
                // The status and a statistics event with all counts set to zero are published, and
                // ExportToFile is called, before any request is built.
                searchStatus = ExportStrings.SearchingStatus();
                TaskRunnerEventSource.SetEventStatistics(ExportStrings.SearchingEvent(), "", "", 0, 0, 0, 0, 0, 0, 0);
                ExportToFile();
                if (searchClient != null)
                {
                    if (searchServiceType == Pelvera.SharePoint.Remoting.Search.SearchServiceType.FastSearchService)
                    {
                        // The engine takes its settings before the query text is set. Persistence
                        // is turned off, and the result format comes from GetSearchResultType.
                        SearchRequestBase searchEngines = new SearchEngines(searchClient, searchClient.ClientContext());
                        searchEngines.SetTotal(total);
                        searchEngines.SetBeginRow(beginRow);
                        searchEngines.SetRowLimit(ExportSettings.SearchRuleSettings.rowLimit);
                        searchEngines.SetIsEnableStemming(ExportSettings.SearchRuleSettings.EnableStemming);
                        searchEngines.SetTrimDuplicates(ExportSettings.SearchRuleSettings.TrimDuplicates);
                        searchEngines.SetIncludesRankData(ExportSettings.SearchRuleSettings.IncludeRelevanceResults);
                        searchEngines.SetShouldPersist(false);
                        searchEngines.SetResultsFormat(GetSearchResultType());

                        //QueryText 
                        whereCondition1 = queryBuilder.ToString();

                        // Outside site-level scope, the query is narrowed by a path filter built
                        // from scopeUrl, which is URL-path-encoded and then escaped. With no query
                        // yet, the filter alone becomes the query; otherwise the filter is joined
                        // with its AND form.
                        if (ExportSettings.SearchRuleSettings.searchScopeLevel != ScopeLevel.Site)
                        {
                            if (string.IsNullOrWhiteSpace(whereCondition1))
                            {
                                whereCondition1 = ExportStrings.PathFilterPrefix() + FieldNameResolver.ValueFormatter.EscapeValue(System.Web.HttpUtility.UrlPathEncode(scopeUrl));
                            }
                            else
                            {
                                whereCondition1 = whereCondition1 + ExportStrings.AndPathFilterPrefix() + FieldNameResolver.ValueFormatter.EscapeValue(System.Web.HttpUtility.UrlPathEncode(scopeUrl));
                            }
                        }

                        // The all-subsites filter follows the same pattern after the path filter,
                        // so both filters can apply together.
                        if (ExportSettings.SearchRuleSettings.SearchEnumeration == SearchEnumerationLevel.AllSubWeb)
                        {
                            if (string.IsNullOrWhiteSpace(whereCondition1))
                            {
                                whereCondition1 = ExportStrings.AllSubSitesFilter();
                            }
                            else
                            {
                                whereCondition1 += ExportStrings.AndAllSubSitesFilter();
                            }
                        }
                        searchEngines.SetQueryText(whereCondition1);
                        SearchCollector request = new SearchCollector(this, searchClient.ListName(), searchEngines, clientContext.GetServer());
                        // The request runs as a read through requestManager. The total rows and
                        // the query text are read from the engine only after the request returns.
                        requestManager.ExecuteRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.Read, request, false, "");
                        totalResults = Convert.ToInt32(searchEngines.GetTotalRows());
                        responseText = searchEngines.GetQueryText();
                        // Integer division counts whole pages only, and the remainder step after
                        // the branches adds the last partial page. A row limit of zero throws here
                        // after totalResults is already set, and the exception is logged below.
                        pageCount = Convert.ToInt32(searchEngines.GetTotalRows()) / Convert.ToInt32(ExportSettings.SearchRuleSettings.rowLimit);
                    }
                    else if (searchServiceType == Pelvera.SharePoint.Remoting.Search.SearchServiceType.FASTSearchWithFql)
                    {
                        // This engine is a different request type from the first branch. Its path
                        // filter below uses FormatValue instead of EscapeValue.
                        SearchRequestBase searchFasttEngine = new SearchRequestSecondary(searchClient, searchClient.ClientContext());
                        searchFasttEngine.SetTotal(total);
                        searchFasttEngine.SetBeginRow(100);
                        searchFasttEngine.SetResultsFormat(GetSearchResultType());
                        // An empty query is never sent. responseText gets an empty-query message,
                        // and this branch does not update the counts.
                        if (string.IsNullOrWhiteSpace(queryBuilder.ToString()))
                        {
                            responseText = ExportStrings.EmptyFqlQuery();
                        }
                        else
                        {
                            if (ExportSettings.SearchRuleSettings.searchScopeLevel != ScopeLevel.Site)
                            {
                                // The FQL path filter is appended without a check for an empty
                                // query, because the branch above has already excluded that case.
                                whereCondition1 = queryBuilder.ToString() + ExportStrings.FqlPathFilterPrefix() + FieldNameResolver.ValueFormatter.FormatValue(System.Web.HttpUtility.UrlPathEncode(scopeUrl));
                            }
                            else
                            {
                                whereCondition1 = queryBuilder.ToString();
                            }

                            if (ExportSettings.SearchRuleSettings.SearchEnumeration == SearchEnumerationLevel.AllSubWeb)
                            {
                                whereCondition1 += ExportStrings.FqlAllSubSitesFilter();
                            }
                            // The query is trimmed before it is set, which the other two branches
                            // do not do.
                            searchFasttEngine.SetQueryText(whereCondition1.Trim());
                            SearchCollector request = new SearchCollector(this, searchClient.ListName(), searchFasttEngine, clientContext.GetServer());
                            requestManager.ExecuteRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.Read, request, false, "");

                            totalResults = Convert.ToInt32(searchFasttEngine.GetTotalRows());

                            responseText = searchFasttEngine.GetQueryText();
                            pageCount = Convert.ToInt32(searchFasttEngine.GetTotalRows()) / Convert.ToInt32(ExportSettings.SearchRuleSettings.rowLimit);
                        }
                    }
                    else if (searchServiceType == Pelvera.SharePoint.Remoting.Search.SearchServiceType.FastSearchWithCBA)
                    {
                        // The variable keeps the SearchRequestPrimary type, so its
                        // string-returning GetSearchResultType can be called below. The shared
                        // setters are reached through casts to SearchRequestBase.
                        SearchRequestPrimary searchSQLEngine = new SearchRequestPrimary(searchClient, searchClient.ClientContext());
                        ((SearchRequestBase)searchSQLEngine).SetTotal(total);
                        ((SearchRequestBase)searchSQLEngine).SetBeginRow(beginRow);
                        ((SearchRequestBase)searchSQLEngine).SetIsEnableStemming(ExportSettings.SearchRuleSettings.EnableStemming);
                        ((SearchRequestBase)searchSQLEngine).SetTrimDuplicates(ExportSettings.SearchRuleSettings.TrimDuplicates);
                        ((SearchRequestBase)searchSQLEngine).SetIncludesRankData(ExportSettings.SearchRuleSettings.IncludeRelevanceResults);
                        ((SearchRequestBase)searchSQLEngine).SetShouldPersist(false);
                        ((SearchRequestBase)searchSQLEngine).SetResultsFormat(GetSearchResultType());

                        whereCondition1 = queryBuilder.ToString();

                        // When a result type is configured, the query is wrapped with the engine's
                        // result-type text, but only if both that text and the query are
                        // non-empty; otherwise the query passes unchanged. Enumeration wraps the
                        // result-type text first, and a sort expression selects the ranked format.
                        if (ExportSettings.SearchRuleSettings.SearchResultsType != Pelvera.SharePoint.Remoting.Search.SearchResultType.None)
                        {
                            string rankResultType = searchSQLEngine.GetSearchResultType();

                            if (!string.IsNullOrWhiteSpace(rankResultType) && !string.IsNullOrWhiteSpace(whereCondition1))
                            {
                                if (ExportSettings.SearchRuleSettings.SearchEnumeration != SearchEnumerationLevel.None)
                                {
                                    rankResultType = string.Format(ExportStrings.EnumeratedResultTypeFormat(), rankResultType);
                                }
                                if (!string.IsNullOrEmpty(sortExpression))
                                {
                                    whereCondition1 = string.Format(ExportStrings.RankedResultTypeQueryFormat(), whereCondition1, rankResultType, sortExpression);
                                }
                                else
                                {
                                    whereCondition1 = string.Format(ExportStrings.ResultTypeQueryFormat(), whereCondition1, rankResultType);
                                }
                            }
                        }
                        else
                        {
                            // With no result type, enumeration chooses between the two enumerated
                            // formats. Without enumeration, the query changes only when a sort
                            // expression exists, and that expression is passed in the slot that
                            // the result type fills above.
                            if (ExportSettings.SearchRuleSettings.SearchEnumeration != SearchEnumerationLevel.None)
                            {
                                if (!string.IsNullOrEmpty(sortExpression))
                                {
                                    whereCondition1 = string.Format(ExportStrings.EnumeratedRankedQueryFormat(), whereCondition1, sortExpression);
                                }
                                else
                                {
                                    whereCondition1 = string.Format(ExportStrings.EnumeratedQueryFormat(), whereCondition1);
                                }
                            }
                            else
                            {

                                if (!string.IsNullOrEmpty(sortExpression))
                                {
                                    whereCondition1 = string.Format(ExportStrings.ResultTypeQueryFormat(), whereCondition1, sortExpression);
                                }
                            }
                        }
                        // The scope is looked up by display name ignoring case, and its ScopeName
                        // (not its display name) goes into the query; with no match, empty text.
                        if (!string.IsNullOrEmpty(ExportSettings.SearchRuleSettings.Scope))
                        {
                            var validScopes = scopeItems.Cast<ScopeItem>().Where(scope => string.Compare(scope.GetDisplayName(), ExportSettings.SearchRuleSettings.Scope, true) == 0).Select(scope => scope.ScopeName);
                            whereCondition1 = string.Format(ExportStrings.ScopeQueryFormat(), whereCondition1, validScopes.FirstOrDefault());
                        }
                        // The final query is logged before the request and the total is logged
                        // after it, so each search of this kind leaves both in the log.
                        Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.SearchServiceLogSource(), ExportStrings.PrimarySearchLogTitle(), whereCondition1);

                        ((SearchRequestBase)searchSQLEngine).SetQueryText(whereCondition1);
                        SearchCollector request = new SearchCollector(this, searchClient.ListName(), searchSQLEngine, clientContext.GetServer());
                        requestManager.ExecuteRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.Read, request, false, "");

                        totalResults = Convert.ToInt32(((SearchRequestBase)searchSQLEngine).GetTotalRows());

                        responseText = ((SearchRequestBase)searchSQLEngine).GetQueryText();
                        pageCount = Convert.ToInt32(((SearchRequestBase)searchSQLEngine).GetTotalRows()) / Convert.ToInt32(ExportSettings.SearchRuleSettings.rowLimit);
                        Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.SearchServiceLogSource(), ExportStrings.PrimarySearchLogTitle(), totalResults.ToString());
                    }
                    // Adds one page for a partial remainder, based on totalResults. For example,
                    // with a row limit of 100, 250 rows gives 3 pages and 200 gives 2. A total of
                    // zero never adds a page.
                    if (Convert.ToInt32(totalResults) % Convert.ToInt32(ExportSettings.SearchRuleSettings.rowLimit) != 0 && totalResults > 0)
                    {
                        pageCount++;
                    }
                }
            }
            catch (Exception ecp)
            {
                // Only the exception message is logged. totalResults may already hold the new
                // total if a later step, such as the page division, fails.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.SearchServiceLogSource(), ExportStrings.PrimarySearchLogTitle(), ecp.Message);
            }
            finally
            {
                // responseText is not cleared at the start, so an earlier value, such as a message
                // from BuildRuleExpression, can also be copied. lastResponse changes only when
                // responseText is non-empty, and this step runs even after an exception.
                if (!string.IsNullOrEmpty(responseText)) lastResponse = responseText;
            }
        }

        /// <summary>
        /// Pairs each rule type with the property types it accepts. Text, integer and decimal each
        /// accept only their own kind, and date-time accepts either date-time or date. Any other
        /// rule type gives false. The == comparisons are ordinal, so case must match exactly,
        /// unlike the case-insensitive name comparison in the callers.
        /// </summary>
        private bool IsRuleTypeMatch(string ruleType, string propertyType)
        {
            bool runexecutestatus = false;
            try
            {
                if (ruleType == ExportStrings.TextRuleType())
                {
                    if (propertyType == ExportStrings.TextPropertyType())
                    {
                        runexecutestatus = true;
                    }
                }
                else if (ruleType == ExportStrings.IntegerRuleType())
                {
                    if (propertyType == ExportStrings.IntegerPropertyType())
                    {
                        runexecutestatus = true;
                    }
                }
                else if (ruleType == ExportStrings.DecimalRuleType())
                {
                    if (propertyType == ExportStrings.DecimalPropertyType())
                    {
                        runexecutestatus = true;
                    }
                }
                else if (ruleType == ExportStrings.DateTimeRuleType())
                {
                    if (propertyType == ExportStrings.DateTimePropertyType() || propertyType == ExportStrings.DatePropertyType())
                    {
                        runexecutestatus = true;
                    }
                }
                else
                {
                    runexecutestatus = false;
                }
            }
            catch (Exception ecp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.SearchLogSource(), ExportStrings.RuleTypeMatchFailed(), ecp.Message);

            }
            return runexecutestatus;
        }

        /// <summary>
        /// Runs one search through SPSearch with the query wrapped in list-specific formats, then
        /// stores the totals and the page count as RunPrimarySearch does. There are no service-type
        /// branches and no path or subsite filters, and the list name from searchClient is always
        /// part of the query.
        /// </summary>
        private void RunSimpleSearch(long total, long beginRow)
        {
            string searchKeyWord = string.Empty;
            try
            {
                searchStatus = ExportStrings.SearchingStatus();
                TaskRunnerEventSource.SetEventStatistics(ExportStrings.SearchingEvent(), "", "", 0, 0, 0, 0, 0, 0, 0);

                ExportToFile();

                // A new SPSearch is created on each call and configured from the settings, with
                // persistence turned off.
                SPSearch _iPSearchService = new SPSearch(searchClient, searchClient.ClientContext());
                _iPSearchService.SetTotal(total);
                _iPSearchService.SetBeginRow(beginRow);
                _iPSearchService.SetIsEnableStemming(ExportSettings.SearchRuleSettings.EnableStemming);
                _iPSearchService.SetTrimDuplicates(ExportSettings.SearchRuleSettings.TrimDuplicates);
                _iPSearchService.SetIncludesRankData(ExportSettings.SearchRuleSettings.IncludeRelevanceResults);
                _iPSearchService.SetShouldPersist(false);
                _iPSearchService.SetResultsFormat(GetSearchResultType());
                searchKeyWord = queryBuilder.ToString();
                // With no keywords, the query names the list alone. Otherwise the list name and
                // the keyword text are combined in one format.
                if (string.IsNullOrWhiteSpace(searchKeyWord))
                {
                    searchKeyWord = string.Format(ExportStrings.ListQueryFormat(), searchClient.ListName());
                }
                else
                {
                    searchKeyWord = string.Format(ExportStrings.ListKeywordQueryFormat(), searchClient.ListName(), searchKeyWord);
                }

                // Result type, enumeration and sort follow the same decision tree as the CBA
                // branch of RunPrimarySearch, but they use the list-specific formats.
                if (ExportSettings.SearchRuleSettings.SearchResultsType != Pelvera.SharePoint.Remoting.Search.SearchResultType.None)
                {
                    var results = _iPSearchService.GetSearchResultType();
                    if (!string.IsNullOrWhiteSpace(results) && !string.IsNullOrWhiteSpace(searchKeyWord))
                    {
                        if (ExportSettings.SearchRuleSettings.SearchEnumeration != SearchEnumerationLevel.None)
                        {
                            results = string.Format(ExportStrings.EnumeratedResultTypeFormat(), results);
                        }
                        if (!string.IsNullOrEmpty(sortExpression))
                        {
                            searchKeyWord = string.Format(ExportStrings.ListRankedResultTypeQueryFormat(), searchKeyWord, results, sortExpression);
                        }
                        else
                        {
                            searchKeyWord = string.Format(ExportStrings.ListResultTypeQueryFormat(), searchKeyWord, results);
                        }
                    }
                }
                else
                {
                    if (ExportSettings.SearchRuleSettings.SearchEnumeration != SearchEnumerationLevel.None)
                    {
                        if (!string.IsNullOrEmpty(sortExpression))
                        {
                            searchKeyWord = string.Format(ExportStrings.ListEnumeratedRankedQueryFormat(), searchKeyWord, sortExpression);
                        }
                        else
                        {
                            searchKeyWord = string.Format(ExportStrings.ListEnumeratedQueryFormat(), searchKeyWord);
                        }
                    }
                    else if (!string.IsNullOrEmpty(sortExpression))
                    {
                        searchKeyWord = string.Format(ExportStrings.ListResultTypeQueryFormat(), searchKeyWord, sortExpression);
                    }
                }
                if (!string.IsNullOrEmpty(ExportSettings.SearchRuleSettings.Scope))
                {
                    // The matched scope's display name goes into the query here, not its ScopeName
                    // as in the CBA branch. When nothing matches, FirstOrDefault gives null, which
                    // string.Format writes as empty.
                    var validScopes = scopeItems.Cast<ScopeItem>().Where(scope => string.Compare(scope.GetDisplayName(), ExportSettings.SearchRuleSettings.Scope, true) == 0).Select(s => s.GetDisplayName());
                    searchKeyWord = string.Format(ExportStrings.ListScopeQueryFormat(), searchKeyWord, validScopes.FirstOrDefault());
                }
                _iPSearchService.SetQueryText(searchKeyWord);
                SearchCollector request = new SearchCollector(this, searchClient.ListName(), _iPSearchService, clientContext.GetServer());
                requestManager.ExecuteRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.Read, request, false, "");

                // The totals are read only after the request returns.
                totalResults = Convert.ToInt32(_iPSearchService.GetTotalRows());
                responseText = _iPSearchService.GetQueryText();

                // A row limit of zero makes this division throw, and the catch below logs the
                // exception, leaving pageCount unchanged.
                pageCount = Convert.ToInt32(_iPSearchService.GetTotalRows()) / Convert.ToInt32(ExportSettings.SearchRuleSettings.rowLimit);
                // Same remainder rule as the primary search. For example, with a row limit of 100,
                // 150 rows gives 1 from the division, then 2 after this step.
                if (Convert.ToInt32(totalResults) % Convert.ToInt32(ExportSettings.SearchRuleSettings.rowLimit) != 0 && totalResults > 0)
                {
                    pageCount++;
                }
            }
            catch (Exception ecp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.SearchServiceLogSource(), ExportStrings.SimpleSearchFailed(), ecp.Message);
            }
            finally
            {
                // As in RunPrimarySearch, lastResponse changes only when responseText is
                // non-empty, including after an exception.
                if (!string.IsNullOrEmpty(responseText)) lastResponse = responseText;
            }
        }

        /// <summary>
        /// Writes one line to logWriter naming the user, the select part and the from part, plus
        /// either the range filters or the filter, each passed through FormatValue. The user name
        /// lookup sits outside the try, so an exception there reaches the caller.
        /// </summary>
        private void ValidateRunQuery(string select, string from, string filter, string rangeFilters)
        {
            string format = ExportContracts.AccessAuthorization.GetUserName();
            // An empty user name is replaced by a default. A null name is not replaced, because it
            // does not equal string.Empty.
            if (format == string.Empty)
            {
                format = ExportStrings.DefaultUserName();
            }
            try
            {
                // The BasedFaster search type logs the range filters. Every other search type logs
                // the filter instead.
                if (ExportSettings.SearchRuleSettings.SearchType == SearchMethod.BasedFaster)
                {
                    logWriter.WriteLine(ExportStrings.QueryLogFormat(), new object[] { format, FieldNameResolver.ValueFormatter.FormatValue(select), FieldNameResolver.ValueFormatter.FormatValue(from), FieldNameResolver.ValueFormatter.FormatValue(rangeFilters) });
                }
                else
                {
                    logWriter.WriteLine(ExportStrings.QueryLogFormat(), new object[] { format, FieldNameResolver.ValueFormatter.FormatValue(select), FieldNameResolver.ValueFormatter.FormatValue(from), FieldNameResolver.ValueFormatter.FormatValue(filter) });
                }
                // Flushing writes the line out immediately instead of leaving it in the writer's
                // buffer.
                logWriter.Flush();
            }
            catch (Exception ecp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.SearchLogSource(), ExportStrings.QueryLogFailed(), ecp.Message);
            }
        }


        /// <summary>
        /// The search methods publish their status statistics through this property, which returns
        /// ExportWriter.
        /// </summary>
        public ExportContracts.ExportClient TaskRunnerEventSource
        {
            get { return this.ExportWriter; }
        }

        /// <summary>
        /// Returns the resultsSet field as a reference, so callers see later changes made to that
        /// data set.
        /// </summary>
        public DataSet ResultsDataSet
        {
            get { return this.resultsSet; }
        }
    }
}
