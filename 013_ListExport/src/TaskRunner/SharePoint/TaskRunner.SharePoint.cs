/*
 * Builds and submits SharePoint search queries for a task runner, and manages the log and metadata
 * files that a task writes. The search methods read settings from taskXML and compose a query from
 * queryCopy plus scope, filter and result-type fragments. They submit it through taskHandler and
 * leave the result count, page count and last message in shared fields.
 * CreateTaskActivityPersistance opens the writers that WriteMetaDataToFile and other code use, and
 * CloseTaskActivityPersistance must follow it to close them and, in export mode, copy the metadata
 * file out. The remaining members expose progress: a counter of repeated status codes, and row
 * totals from which a percentage is derived.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;
using System.Data;
using System.Web;
using Pelvera.SharePoint.Remoting.Search;
using Pelvera.SharePoint.Remoting.UI;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace TaskRunner.SharePoint
{
    public partial class TaskRunner : TaskRunnerBase, IExtendedTaskRunner, ITaskProgressSource
    {
        /// <summary>
        /// Joins the InternalRule of each accepted rule, each followed by the rule separator, into
        /// one string. Problems are reported through the searchRuleError field, not the return
        /// value. A rule without subRules is always accepted. A rule with subRules is accepted only
        /// when a searchRulesMetadata entry has the same display name (case-insensitive) and a
        /// compatible data type.
        /// </summary>
        private string GetSearchRule(SearchRules inSearch)
        {
            // Cleared on every call. Because the loop keeps going after an error, a later rule's
            // error overwrites an earlier one, so only the last problem survives.
            searchRuleError = "";
            StringBuilder sbSearchRule = new StringBuilder();
            // Stays true until a metadata entry's display name matches. If it is still true after
            // the inner loop, no entry matched and the not-found error is recorded.
            bool found = true;
            try
            {
                foreach (Rules rule in inSearch.Rules)
                {
                    found = true;
                    if (rule.subRules != null)
                    {
                        foreach (SearchRulesMetadata searchRuleMeta in searchRulesMetadata)
                        {
                            if (string.Compare(searchRuleMeta.GetDisplayName(), rule.subRules.DisplayName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            {
                                // A name match ends the search whether or not the type fits. A
                                // mismatched rule is left out of the result and recorded as a type
                                // error.
                                found = false;
                                if (CheckSearchMetadataType(rule.subRules.type, searchRuleMeta.GetDataType()))
                                {
                                    sbSearchRule.Append(rule.InternalRule).Append(Strings.RuleSeparator());
                                    break;
                                }
                                else
                                {
                                    searchRuleError = Strings.MetadataTypeMismatch();
                                    break;
                                }
                            }
                        }
                        // Reached for a rule whose display name matched no metadata entry. That
                        // rule is skipped, and the error names the display name it looked for.
                        if (found)
                        {
                            searchRuleError = Strings.MetadataNotFoundPrefix() + rule.subRules.DisplayName + Strings.MetadataNotFoundSuffix();
                        }
                    }
                    else
                    {
                        sbSearchRule.Append(rule.InternalRule).Append(Strings.RuleSeparator());
                    }
                }
            }
            catch (Exception exp)
            {
                Logger.GetInstance().WriteToLog(Strings.LogSourceSearchManager(), Strings.LogGetSearchRule(), exp.Message);
            }
            return sbSearchRule.ToString();
        }
        /// <summary>
        /// Passes the configured result type through unchanged for each value listed in the switch,
        /// and turns any other value into All. All is also what the method returns if reading the
        /// settings throws.
        /// </summary>
        private SearchResultType GetSearchResultType()
        {
            SearchResultType SearchResultType = SearchResultType.All;
            try
            {
                switch (taskXML.SearchRuleSettings.SearchResultsType)
                {
                    case SearchResultType.Document:
                        SearchResultType = SearchResultType.Document;
                        break;
                    case SearchResultType.Item:
                        SearchResultType = SearchResultType.Item;
                        break;
                    case SearchResultType.Message:
                        SearchResultType = SearchResultType.Message;
                        break;
                    case SearchResultType.Meeting:
                        SearchResultType = SearchResultType.Meeting;
                        break;
                    case SearchResultType.None:
                        SearchResultType = SearchResultType.None;
                        break;
                    case SearchResultType.Person:
                        SearchResultType = SearchResultType.Person;
                        break;
                    case SearchResultType.Presentation:
                        SearchResultType = SearchResultType.Presentation;
                        break;
                    case SearchResultType.Spreadsheet:
                        SearchResultType = SearchResultType.Spreadsheet;
                        break;
                    case SearchResultType.Task:
                        SearchResultType = SearchResultType.Task;
                        break;
                    case SearchResultType.Database:
                        SearchResultType = SearchResultType.Database;
                        break;
                    case SearchResultType.Publishing:
                        SearchResultType = SearchResultType.Publishing;
                        break;
                    case SearchResultType.WebPage:
                        SearchResultType = SearchResultType.WebPage;
                        break;
                    case SearchResultType.PublishingPage:
                        SearchResultType = SearchResultType.PublishingPage;
                        break;
                    case SearchResultType.Site:
                        SearchResultType = SearchResultType.Site;
                        break;
                    case SearchResultType.SubSite:
                        SearchResultType = SearchResultType.SubSite;
                        break;
                    case SearchResultType.Survey:
                        SearchResultType = SearchResultType.Survey;
                        break;
                    case SearchResultType.List:
                        SearchResultType = SearchResultType.List;
                        break;
                    case SearchResultType.Folder:
                        SearchResultType = SearchResultType.Folder;
                        break;
                    case SearchResultType.Library:
                        SearchResultType = SearchResultType.Library;
                        break;
                    case SearchResultType.Video:
                        SearchResultType = SearchResultType.Video;
                        break;
                    case SearchResultType.Audio:
                        SearchResultType = SearchResultType.Audio;
                        break;
                    default:
                        SearchResultType = SearchResultType.All;
                        break;
                }
            }
            catch (Exception exp)
            {
                Logger.GetInstance().WriteToLog(Strings.LogSourceSearchManager(), Strings.LogGetSearchResultType(), exp.Message);
            }
            return SearchResultType;
        }
        /// <summary>
        /// Runs one search page starting at StartRow using the configured search service. It sets
        /// totalResultCount, searchMessage and counter, the number of pages of rowLimit rows needed
        /// to cover all results. If sourceContext is null, nothing is searched and those fields
        /// keep their previous values.
        /// </summary>
        private void HandleSearchListItems(Int64 StartRow, long RowLimit)
        {
            String strQuery = String.Empty;
            try
            {
                // Publishes the searching state to listeners before any request is made, with all
                // numeric event arguments zero.
                currentActivity = Strings.SearchingStatus();
                TaskRunnerEventSource.OnRunnerEvent(Strings.SearchingEventMessage(), string.Empty, string.Empty, 0, 0, 0, 0, 0, 0, 0);
                nCommonExceptionFileCount();

                if (sourceContext != null)
                {
                    if (searchServiceType == SearchServiceType.SharePointSearchAPI)
                    {
                        SearchQuery searchRes = new RestSearchQuery(sourceContext, sourceContext.GetApiType());
                        searchRes.FirstRow(StartRow);
                        searchRes.RowLimit(RowLimit);
                        // The row limit from the settings is applied after the RowLimit argument.
                        // Since the later call is the one that remains set, the configured value
                        // is the one the query carries.
                        searchRes.RowLimit(Convert.ToInt64(taskXML.SearchRuleSettings.rowLimit));
                        searchRes.EnableStemming(taskXML.SearchRuleSettings.EnableStemming);
                        searchRes.TrimDuplicates(taskXML.SearchRuleSettings.TrimDuplicates);
                        searchRes.IncludeRelevanceResults(taskXML.SearchRuleSettings.IncludeRelevanceResults);
                        searchRes.IncludeHighConfidenceOnly(false);
                        searchRes.SearchResultType(GetSearchResultType());
                        // The base query text. The scope and file-extension clauses below are
                        // attached to it, or stand alone when it is blank, so that no leading
                        // separator is left on an empty query.
                        strQuery = queryCopy.ToString();
                        if (taskXML.SearchRuleSettings.searchScopeLevel != ScopeLevel.AllScopes)
                        {
                            if (String.IsNullOrWhiteSpace(strQuery))
                            {
                                // The scope URL is path-encoded first and then query-escaped, so
                                // spaces and reserved characters in it do not break the query
                                // syntax.
                                strQuery = Strings.ScopeQueryPrefix() + TextFormatter.EscapeQuery(HttpUtility.UrlPathEncode(scopeUrl));
                            }
                            else
                            {
                                strQuery = strQuery + Strings.ScopeQuerySeparator() + TextFormatter.EscapeQuery(HttpUtility.UrlPathEncode(scopeUrl));
                            }
                        }
                        if (taskXML.SearchRuleSettings.SearchEnumeration == SearchEnumerationLevel.FileExtension)
                        {
                            if (String.IsNullOrWhiteSpace(strQuery))
                            {
                                strQuery = Strings.FileExtensionQuery();
                            }
                            else
                            {
                                strQuery += Strings.FileExtensionQueryAppend();
                            }
                        }

                        searchRes.QueryText(strQuery);
                        SearchRequest sPoSearch = new SearchRequest(this, sourceContext.GetWebUrl(), searchRes, credentialSource.GetCredentials());
                        // The request is submitted before the counts are read, because
                        // SearchResultsCount and GetLastMessage report the outcome of this
                        // submission.
                        taskHandler.SubmitRequest(RequestType.Search, sPoSearch, false, "");

                        totalResultCount = Convert.ToInt32(searchRes.SearchResultsCount());
                        searchMessage = searchRes.GetLastMessage();
                        // Integer division gives the number of full pages. For example, 250
                        // results with rowLimit 100 gives 2 here, and the remainder check after
                        // the branches raises it to 3. A rowLimit of zero makes this throw, and
                        // the catch logs it.
                        counter = Convert.ToInt32(searchRes.SearchResultsCount()) / Convert.ToInt32(taskXML.SearchRuleSettings.rowLimit);
                    }
                    else if (searchServiceType == SearchServiceType.SharePointSearchServiceBased)
                    {
                        SearchQuery searcher = new ServiceSearchQuery(sourceContext, sourceContext.GetApiType());
                        searcher.FirstRow(StartRow);
                        // This service asks for a fixed 100 rows per request, while the page count
                        // below still divides by the configured rowLimit.
                        searcher.RowLimit(100);
                        searcher.SearchResultType(GetSearchResultType());
                        // A blank base query sends no request and only sets a message.
                        // totalResultCount and counter keep whatever values they held before this
                        // call.
                        if (String.IsNullOrWhiteSpace(queryCopy.ToString()))
                        {
                            searchMessage = Strings.EmptyQueryMessage();
                        }
                        else
                        {
                            if (taskXML.SearchRuleSettings.searchScopeLevel != ScopeLevel.AllScopes)
                            {
                                // Unlike the REST branch, the scope is added only when a base
                                // query exists, and the encoded URL goes through Escape rather
                                // than EscapeQuery.
                                strQuery = queryCopy.ToString() + Strings.ServiceScopeSeparator() + TextFormatter.Escape(HttpUtility.UrlPathEncode(scopeUrl));
                            }
                            else
                            {
                                strQuery = queryCopy.ToString();
                            }
                            if (taskXML.SearchRuleSettings.SearchEnumeration == SearchEnumerationLevel.FileExtension)
                            {
                                strQuery += Strings.ServiceFileExtensionQuery();
                            }
                            searcher.QueryText(strQuery.Trim());
                            SearchRequest sPoSearch = new SearchRequest(this, sourceContext.GetWebUrl(), searcher, credentialSource.GetCredentials());
                            taskHandler.SubmitRequest(RequestType.Search, sPoSearch, false, "");
                            totalResultCount = Convert.ToInt32(searcher.SearchResultsCount());
                            searchMessage = searcher.GetLastMessage();
                            counter = Convert.ToInt32(searcher.SearchResultsCount()) / Convert.ToInt32(taskXML.SearchRuleSettings.rowLimit);
                        }
                    }
                    else if (searchServiceType == SearchServiceType.LegacySearch)
                    {
                        LegacySearch legasySearch = new LegacySearch(sourceContext, sourceContext.GetApiType());
                        legasySearch.FirstRow(StartRow);
                        legasySearch.RowLimit(RowLimit);
                        legasySearch.EnableStemming(taskXML.SearchRuleSettings.EnableStemming);
                        legasySearch.TrimDuplicates(taskXML.SearchRuleSettings.TrimDuplicates);
                        legasySearch.IncludeRelevanceResults(taskXML.SearchRuleSettings.IncludeRelevanceResults);
                        legasySearch.IncludeHighConfidenceOnly(false);
                        legasySearch.SearchResultType(GetSearchResultType());
                        strQuery = queryCopy.ToString();
                        string SearchResult;
                        // The legacy query is composed in one of three ways. With a specific
                        // result type, the type's fragment is added, wrapped for enumeration if
                        // enumeration is set, and combined with the filter when one exists. With
                        // All and enumeration set, an enumeration clause is added with or without
                        // the filter. Otherwise only a non-empty filter is added.
                        if (taskXML.SearchRuleSettings.SearchResultsType != SearchResultType.All)
                        {
                            SearchResult = legasySearch.GetSearchResult();
                            // The result-type fragment is applied only when both it and the base
                            // query are non-blank. If either is blank, the query goes out without
                            // any type restriction.
                            if (!string.IsNullOrWhiteSpace(SearchResult) && !string.IsNullOrWhiteSpace(strQuery))
                            {
                                if (taskXML.SearchRuleSettings.SearchEnumeration != SearchEnumerationLevel.None)
                                {
                                    SearchResult = string.Format(Strings.ResultTypeEnumerationFormat(), SearchResult);
                                }
                                if (!string.IsNullOrEmpty(searchFilter))
                                {
                                    strQuery = string.Format(Strings.LegacyQueryResultFilterFormat(), strQuery, SearchResult, searchFilter);
                                }
                                else
                                {
                                    strQuery = string.Format(Strings.LegacyQueryResultFormat(), strQuery, SearchResult);
                                }
                            }
                        }
                        else if (taskXML.SearchRuleSettings.SearchEnumeration != SearchEnumerationLevel.None)
                        {
                            if (!string.IsNullOrEmpty(searchFilter))
                            {
                                strQuery = string.Format(Strings.LegacyQueryEnumerationFilterFormat(), strQuery, searchFilter);
                            }
                            else
                            {
                                strQuery = string.Format(Strings.LegacyQueryEnumerationFormat(), strQuery);
                            }
                        }
                        else
                        {
                            if (!string.IsNullOrEmpty(searchFilter))
                            {
                                // This reuses the result format, with the filter passed in the
                                // slot that otherwise holds the result-type fragment.
                                strQuery = string.Format(Strings.LegacyQueryResultFormat(), strQuery, searchFilter);
                            }
                        }
                        if (!string.IsNullOrEmpty(taskXML.SearchRuleSettings.Scope))
                        {
                            // Takes the URL of the first scope whose level equals the scope level
                            // name, compared with the current culture. If none matches,
                            // FirstOrDefault gives null, which string.Format renders as empty
                            // text.
                            var scopes = (from Scope oScope in Scopes where oScope.GetLevel().Equals(Strings.ScopeLevelName(), StringComparison.CurrentCulture) select oScope.GetUrl());
                            strQuery = string.Format(Strings.LegacyQueryScopeFormat(), strQuery, scopes.FirstOrDefault());
                        }
                        // The final query text is logged before submission, and the result count
                        // is logged afterwards, so a log entry pairs each query with its count.
                        Logger.GetInstance().WriteToLog(Strings.LogSourceSearch(), Strings.LogHandleSearchListItems(), strQuery);
                        legasySearch.QueryText(strQuery);
                        SearchRequest legacySearch = new SearchRequest(this, sourceContext.GetWebUrl(), legasySearch, credentialSource.GetCredentials());
                        taskHandler.SubmitRequest(RequestType.Search, legacySearch, false, "");
                        totalResultCount = Convert.ToInt32(legasySearch.SearchResultsCount());
                        searchMessage = legasySearch.GetLastMessage();
                        counter = Convert.ToInt32(legasySearch.SearchResultsCount()) / Convert.ToInt32(taskXML.SearchRuleSettings.rowLimit);
                        Logger.GetInstance().WriteToLog(Strings.LogSourceSearch(), Strings.LogHandleSearchListItems(), totalResultCount.ToString());
                    }
                    // Turns the floor division into a ceiling. A remainder adds one partial page,
                    // and zero results stay at zero pages. For example, 200 results with rowLimit
                    // 100 stays at 2, while 201 becomes 3.
                    if (Convert.ToInt32(totalResultCount) % Convert.ToInt32(taskXML.SearchRuleSettings.rowLimit) != 0 && totalResultCount > 0)
                    {
                        counter = counter + 1;
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog(Strings.LogSourceSearch(), Strings.LogHandleSearchListItems(), ex.Message);
            }
            finally
            {
                // Runs even when the search threw. The last log message is replaced only by a
                // non-empty message, so an empty result keeps the earlier text.
                if (!String.IsNullOrEmpty(searchMessage))
                {
                    lastlogmessage = searchMessage;
                }
            }
        }
        /// <summary>
        /// Runs one list-item search page. Unlike HandleSearchListItems, it always uses
        /// ListItemSearch and does not test sourceContext for null, so a null context throws inside
        /// the try and is only logged. It fills the same totalResultCount, searchMessage and
        /// counter fields.
        /// </summary>
        private void SearchSPListItems(Int64 StartRow, long RowLimit)
        {
            String strQuery = String.Empty;
            try
            {
                currentActivity = Strings.SearchingStatus();
                TaskRunnerEventSource.OnRunnerEvent(Strings.SearchingEventMessage(), string.Empty, string.Empty, 0, 0, 0, 0, 0, 0, 0);
                nCommonExceptionFileCount();

                ListItemSearch spSearch = new ListItemSearch(sourceContext, sourceContext.GetApiType());
                spSearch.FirstRow(StartRow);
                spSearch.RowLimit(RowLimit);
                spSearch.EnableStemming(taskXML.SearchRuleSettings.EnableStemming);
                spSearch.TrimDuplicates(taskXML.SearchRuleSettings.TrimDuplicates);
                spSearch.IncludeRelevanceResults(taskXML.SearchRuleSettings.IncludeRelevanceResults);
                spSearch.IncludeHighConfidenceOnly(false);
                spSearch.SearchResultType(GetSearchResultType());
                strQuery = queryCopy.ToString();
                // The query is always tied to the current web URL, either on its own or wrapped
                // around the existing query text. After this point the query is therefore never
                // blank for the checks below.
                if (string.IsNullOrWhiteSpace(strQuery))
                {
                    strQuery = string.Format(Strings.SiteQueryFormat(), sourceContext.GetWebUrl());
                }
                else
                {
                    strQuery = string.Format(Strings.SiteQueryTextFormat(), sourceContext.GetWebUrl(), strQuery);
                }
                string SearchResult;
                // Same three-way composition as the legacy branch, using the list-specific format
                // strings: a result-type fragment, an enumeration clause, or a bare filter.
                if (taskXML.SearchRuleSettings.SearchResultsType != SearchResultType.All)
                {
                    SearchResult = spSearch.GetSearchResult();
                    if (!string.IsNullOrWhiteSpace(SearchResult) && !string.IsNullOrWhiteSpace(strQuery))
                    {
                        if (taskXML.SearchRuleSettings.SearchEnumeration != SearchEnumerationLevel.None)
                        {
                            SearchResult = string.Format(Strings.ResultTypeEnumerationFormat(), SearchResult);
                        }
                        if (!string.IsNullOrEmpty(searchFilter))
                        {
                            strQuery = string.Format(Strings.ListQueryResultFilterFormat(), strQuery, SearchResult, searchFilter);
                        }
                        else
                        {
                            strQuery = string.Format(Strings.ListQueryResultFormat(), strQuery, SearchResult);
                        }
                    }
                }
                else
                {
                    if (taskXML.SearchRuleSettings.SearchEnumeration != SearchEnumerationLevel.None)
                    {
                        if (!string.IsNullOrEmpty(searchFilter))
                        {
                            strQuery = string.Format(Strings.ListQueryEnumerationFilterFormat(), strQuery, searchFilter);
                        }
                        else
                        {
                            strQuery = string.Format(Strings.ListQueryEnumerationFormat(), strQuery);
                        }
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(searchFilter))
                        {
                            // As in the legacy branch, the result format is reused with the filter
                            // in the result-type slot.
                            strQuery = string.Format(Strings.ListQueryResultFormat(), strQuery, searchFilter);
                        }
                    }
                }
                if (!string.IsNullOrEmpty(taskXML.SearchRuleSettings.Scope))
                {
                    var scopes = (from Scope oScope in Scopes where oScope.GetLevel().Equals(Strings.ScopeLevelName(), StringComparison.CurrentCulture) select oScope.GetUrl());
                    strQuery = string.Format(Strings.ListQueryScopeFormat(), strQuery, scopes.FirstOrDefault());
                }
                spSearch.QueryText(strQuery);
                SearchRequest slSearch = new SearchRequest(this, sourceContext.GetWebUrl(), spSearch, credentialSource.GetCredentials());
                // The counts are read only after submission, because they describe this request's
                // outcome.
                taskHandler.SubmitRequest(RequestType.Search, slSearch, false, "");
                totalResultCount = Convert.ToInt32(spSearch.SearchResultsCount());
                searchMessage = spSearch.GetLastMessage();
                counter = Convert.ToInt32(spSearch.SearchResultsCount()) / Convert.ToInt32(taskXML.SearchRuleSettings.rowLimit);
                // Rounds the page count up. For example, 45 results with rowLimit 20 gives 2 from
                // the division and 3 after this step.
                if (Convert.ToInt32(totalResultCount) % Convert.ToInt32(taskXML.SearchRuleSettings.rowLimit) != 0 && totalResultCount > 0)
                {
                    counter = counter + 1;
                }
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog(Strings.LogSourceSearch(), Strings.LogSearchSPListItems(), ex.Message);
            }
            finally
            {
                if (!String.IsNullOrEmpty(searchMessage))
                {
                    lastlogmessage = searchMessage;
                }
            }
        }
        /// <summary>
        /// Returns true only when propertyType is one of four known property types and inputType is
        /// one of the input types paired with it. The fourth property type accepts two input types.
        /// Comparisons use ==, so they are exact and case-sensitive, and an unknown property type
        /// always yields false.
        /// </summary>
        private bool CheckSearchMetadataType(string propertyType, string inputType)
        {
            bool flag = false;
            try
            {
                if (propertyType == Strings.MetadataPropertyType1())
                {
                    if (inputType == Strings.MetadataInputType1())
                    {
                        flag = true;
                    }
                }
                else if (propertyType == Strings.MetadataPropertyType2())
                {
                    if (inputType == Strings.MetadataInputType2())
                    {
                        flag = true;
                    }
                }
                else if (propertyType == Strings.MetadataPropertyType3())
                {
                    if (inputType == Strings.MetadataInputType3())
                    {
                        flag = true;
                    }
                }
                else if (propertyType == Strings.MetadataPropertyType4())
                {
                    if (inputType == Strings.MetadataInputType4() || inputType == Strings.MetadataInputType5())
                    {
                        flag = true;
                    }
                }
                else
                {
                    flag = false;
                }
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog(Strings.LogSourceTaskRunner(), Strings.LogCheckSearchMetadataType(), ex.Message);
            }
            return flag;
        }
        /// <summary>
        /// Writes one separator-joined metadata line, with each value escaped. Keyword searches
        /// write item4 as the third column and other searches write item3, so only three of the
        /// four arguments appear in any line. The writer is created only in export mode; otherwise
        /// the null writer throws and the error is logged.
        /// </summary>
        private void WriteMetaDataToFile(string item1, string item2, string item3, string item4)
        {
            // An empty configured separator falls back to the default, so columns are never
            // written without a separator.
            string strSeparator = exportSettings.GetSeparator();
            if (strSeparator == string.Empty)
            {
                strSeparator = Strings.DefaultSeparator();
            }
            try
            {
                if (taskXML.SearchRuleSettings.SearchType == SearchMethod.Keyword)
                {
                    searchMetaDataWriter.WriteLine(Strings.MetadataLineFormat(), strSeparator, TextFormatter.Escape(item1), TextFormatter.Escape(item2), TextFormatter.Escape(item4));
                }
                else
                {
                    searchMetaDataWriter.WriteLine(Strings.MetadataLineFormat(), strSeparator, TextFormatter.Escape(item1), TextFormatter.Escape(item2), TextFormatter.Escape(item3));
                }
                // Flushed after every line, so the file on disk holds every line written so far
                // even if the task stops without closing it.
                searchMetaDataWriter.Flush();
            }
            catch (Exception ex)
            {
                Logger.GetInstance().WriteToLog(Strings.LogSourceTaskRunner(), Strings.LogWriteMetaDataToFile(), ex.Message);
            }
        }

        /// <summary>
        /// Event source that the search methods raise their status events through.
        /// </summary>
        public IRunnerEventSource TaskRunnerEventSource
        {
            get { return eventSource; }
        }

        /// <summary>
        /// The task's DataSet. CloseTaskActivityPersistance disposes it and sets it to null, after
        /// which this returns null.
        /// </summary>
        public DataSet taskTable
        {
            get { return ds; }
        }

        /// <summary>
        /// Creates the error and running folders under activityLogPath and opens the task's log
        /// writers, each with a header row. Returns true on success. On any exception it returns
        /// false and logs the error, and writers opened before the failure remain open.
        /// CloseTaskActivityPersistance expects every writer created here to be non-null.
        /// </summary>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            bool rateValue = false;
            try
            {
                m_ActivityLogPathRoot = activityLogPath;
                // Folder paths are joined by plain concatenation, so activityLogPath and the
                // folder-name strings must supply the path separators between them.
                m_ActivityLogPathError = activityLogPath + Strings.ErrorFolderName();
                m_ActivityLogPathRunning = activityLogPath + Strings.RunningFolderName();
                if (!System.IO.Directory.Exists(m_ActivityLogPathError))
                {
                    System.IO.Directory.CreateDirectory(m_ActivityLogPathError);
                }
                if (!System.IO.Directory.Exists(m_ActivityLogPathRunning))
                {
                    System.IO.Directory.CreateDirectory(m_ActivityLogPathRunning);
                }
                string nstrSplitChar = exportSettings.GetSeparator();
                if (nstrSplitChar == string.Empty)
                {
                    nstrSplitChar = Strings.DefaultSeparator();
                }

                // Every log file is created in the error folder and opened with append false, so
                // an existing file is overwritten. Encoding.Unicode writes UTF-16 little-endian
                // text with a byte-order mark.
                activityLogWriter = new StreamWriter(m_ActivityLogPathError + Strings.ActivityLogFileName(), false, System.Text.Encoding.Unicode);
                // The activity log header has thirteen columns. The item log header below has the
                // first twelve of the same columns.
                activityLogWriter.WriteLine(TextFormatter.Escape(Strings.LogColumn1()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn2()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn3()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn4()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn5()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn6()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn7()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn8()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn9()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn10()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn11()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn12()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn13()));
                activityLogWriter.Flush();
                itemLogWriter = new StreamWriter(m_ActivityLogPathError + Strings.ItemLogFileName(), false, System.Text.Encoding.Unicode);
                itemLogWriter.WriteLine(TextFormatter.Escape(Strings.LogColumn1()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn2()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn3()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn4()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn5()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn6()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn7()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn8()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn9()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn10()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn11()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn12()));
                itemLogWriter.Flush();
                // The event log gets no header row. bLogFileEvent records that it is open.
                eventLogWriter = new StreamWriter(m_ActivityLogPathError + Strings.EventLogFileName(), false, System.Text.Encoding.Unicode);
                bLogFileEvent = true;
                eventLogWriter.Flush();
                // The export log and metadata file exist only in export mode. Close and
                // WriteMetaDataToFile depend on the same strSwitch test to know whether these
                // writers are present.
                if (strSwitch == Strings.ExportSwitch())
                {
                    exportLogWriter = new StreamWriter(m_ActivityLogPathError + Strings.ExportLogFileName(), false, System.Text.Encoding.Unicode);
                    // The export log header mixes shared column names with two export-specific
                    // ones, six columns in total.
                    exportLogWriter.WriteLine(TextFormatter.Escape(Strings.LogColumn1()) + nstrSplitChar + TextFormatter.Escape(Strings.ExportLogColumn2()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn3()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn4()) + nstrSplitChar + TextFormatter.Escape(Strings.LogColumn6()) + nstrSplitChar + TextFormatter.Escape(Strings.ExportLogColumn6()));
                    exportLogWriter.Flush();
                    searchMetaDataWriter = new StreamWriter(m_ActivityLogPathError + Strings.MetadataFileName(), false, System.Text.Encoding.Unicode);
                    // Three header columns, matching the three values each WriteMetaDataToFile
                    // line writes.
                    searchMetaDataWriter.WriteLine(TextFormatter.Escape(Strings.MetadataColumn1()) + nstrSplitChar + TextFormatter.Escape(Strings.MetadataColumn2()) + nstrSplitChar + TextFormatter.Escape(Strings.MetadataColumn3()));
                    searchMetaDataWriter.Flush();
                }

                rateValue = true;
            }
            catch (Exception ex)
            {
                rateValue = false;
                Logger.GetInstance().WriteToLog(Strings.LogSourceActivity(), Strings.LogCreateTaskActivityPersistance(), ex.Message);
            }
            return rateValue;
        }
        /// <summary>
        /// Closes the writers opened by CreateTaskActivityPersistance and disposes log and ds.
        /// Because it has no null checks or try block, calling it without a successful Create, or
        /// twice, throws to the caller. It returns true whenever it completes.
        /// </summary>
        public bool CloseTaskActivityPersistance()
        {
            activityLogWriter.Flush();
            activityLogWriter.Close();
            activityLogWriter.Dispose();
            activityLogWriter = null;
            itemLogWriter.Flush();
            itemLogWriter.Close();
            itemLogWriter.Dispose();
            itemLogWriter = null;
            eventLogWriter.Flush();
            eventLogWriter.Close();
            eventLogWriter.Dispose();
            eventLogWriter = null;
            privateEventPath = null;
            log.Dispose();
            log = null;
            ds.Dispose();
            ds = null;
            // strSwitch must hold the same value it had at Create time, or the export writers will
            // be left open or dereferenced while null.
            if (strSwitch == Strings.ExportSwitch())
            {
                exportLogWriter.Flush();
                exportLogWriter.Close();
                exportLogWriter.Dispose();
                exportLogWriter = null;
                // The metadata writer is closed before the copy below. Its buffered lines then
                // reach the file, and the read-only FileStream can open a file that no writer
                // still holds for writing.
                searchMetaDataWriter.Flush();
                searchMetaDataWriter.Close();
                searchMetaDataWriter.Dispose();
                searchMetaDataWriter = null;
                if (strSwitch == Strings.ExportSwitch())
                {
                    // The export folder is created only when CreateMetadataFile is set. If the
                    // folder is missing and that flag is off, creating m_MetaDataFileName will
                    // fail.
                    if (taskXML.Metadata.CreateMetadataFile)
                    {
                        if (!System.IO.Directory.Exists(taskXML.Metadata.MetadataFileExportPath))
                        {
                            System.IO.Directory.CreateDirectory(taskXML.Metadata.MetadataFileExportPath);
                        }
                    }
                    if (!string.IsNullOrEmpty(m_MetaDataFileName))
                    {
                        using (FileStream originalFileStream = new FileStream(m_ActivityLogPathError + Strings.MetadataFileName(), FileMode.Open, FileAccess.Read))
                        {
                            // FileMode.Create replaces any existing file at the target, so the
                            // copy is always a fresh duplicate of the error-folder metadata file.
                            using (FileStream metadataFileStream = new FileStream(m_MetaDataFileName, FileMode.Create))
                            {
                                originalFileStream.CopyTo(metadataFileStream);
                            }
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Returns false only when the status is unchanged since the last resetRowCounter call and
        /// that status has repeated at least 1000 times. In every other case it returns true.
        /// </summary>
        public bool isTotalCountOver
        {
            get
            {
                if (bLastCheckValue == currentStatus)
                {
                    if (RowcounterStatus >= 1000)
                        return false;
                    else
                        return true;
                }
                else
                {
                    return true;
                }
            }
        }

        /// <summary>
        /// Counts consecutive calls that see the same status, for the four listed status codes. For
        /// example, the first call with -700 sets the counter to 0 and remembers -700. Each later
        /// call with -700 adds one, so after 1000 such calls isTotalCountOver turns false. Any
        /// status outside the list, or a change of status, starts the count again at 0.
        /// </summary>
        public void resetRowCounter()
        {
            switch (currentStatus)
            {
                case -704:
                case -703:
                case -702:
                case -700:
                    if (bLastCheckValue == currentStatus)
                    {
                        RowcounterStatus++;
                    }
                    else
                    {
                        RowcounterStatus = 0;
                        bLastCheckValue = currentStatus;
                    }
                    break;
                default:
                    RowcounterStatus = 0;
                    bLastCheckValue = currentStatus;
                    break;
            }
        }

        /// <summary>
        /// Reports the isCrawlRunning field as it stands.
        /// </summary>
        public bool crawlStatus
        {
            get { return isCrawlRunning; }
        }

        /// <summary>
        /// Total row count used as the denominator when currentRows sets the progress percentage.
        /// </summary>
        public double totalRows
        {
            get
            {
                return totalRowCount;
            }
            set
            {
                totalRowCount = value;
            }
        }

        /// <summary>
        /// Setting this also updates progressPercent. totalRows must therefore be set first, or the
        /// percentage is computed against the old total.
        /// </summary>
        public double currentRows
        {
            get
            {
                return currentRowCount;
            }
            set
            {
                currentRowCount = value;
                try
                {
                    // Within range, the ratio is rounded to two places before scaling. For
                    // example, 37 of 120 gives 0.3083, which rounds to 0.31 and yields 31. A
                    // negative value, a value above the total, or a total of zero or less gives
                    // 100.
                    if (currentRows >= 0 && currentRows <= totalRows && totalRows > 0)
                    {
                        progressPercent = (int)(System.Math.Round(currentRows / totalRows, 2) * 100);
                    }
                    else
                    {
                        progressPercent = 100;
                    }
                }
                catch (Exception)
                {
                    progressPercent = 0;
                }
            }
        }
    }
}
