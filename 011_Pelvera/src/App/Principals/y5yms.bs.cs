/*
 * Runs queued federated-authentication requests one at a time and holds the option types used for
 * SharePoint search. SearchRequestQueue sends each request into an unbounded buffer linked to a
 * single-slot, single-threaded action block, so requests are processed in arrival order. The
 * caller awaits the request's Completion, and ProcessRequestAsync sets it in a finally block.
 * Processing compares the client's site with the target's site, then checks availability, runs the
 * callback after that check, or runs the callback directly. The option classes expose public
 * paging and filter fields, and two of them map a result-type value to a resource-string label.
 */
using System;
using System.Text;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using Diagnostics2;
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    /// <summary>
    /// Callers get a bool per request: true only when processing succeeded, false when the request
    /// was skipped, declined or failed.
    /// </summary>
    public sealed class SearchRequestQueue
    {
        /// <summary>
        /// Holds the backlog of waiting requests, because the action block below accepts only one
        /// request at a time.
        /// </summary>
        private readonly BufferBlock<SearchRequest> _showResultsInBrowserQueue;
        /// <summary>
        /// Handles the requests that the buffer passes on, one at a time, by calling
        /// ProcessRequestAsync.
        /// </summary>
        private readonly ActionBlock<SearchRequest> _showResultsInBrowserTasks;

        internal SearchRequestQueue()
        {
            _showResultsInBrowserQueue = new BufferBlock<SearchRequest>();
            // BoundedCapacity 1 with MaxDegreeOfParallelism 1 means the block holds just the
            // request it is working on, so no two checks or callbacks overlap.
            _showResultsInBrowserTasks = new ActionBlock<SearchRequest>(ProcessRequestAsync,
                new ExecutionDataflowBlockOptions
                {
                    BoundedCapacity = 1,
                    MaxDegreeOfParallelism = 1
                });
            // PropagateCompletion passes completion of the buffer on to the action block, so the
            // action block finishes after the buffer's remaining requests drain.
            _showResultsInBrowserQueue.LinkTo(_showResultsInBrowserTasks, new DataflowLinkOptions()
            {
                PropagateCompletion = true
            });
        }

        /// <summary>
        /// Queues a request with no callback, which ProcessRequestAsync turns into an availability
        /// check only.
        /// </summary>
        public async Task<bool> EnqueueAsync(ConnectorBase connector)
        {
            SearchRequest request = new SearchRequest(connector);

            // Only federated clients are queued; a null client or any other mode returns false at
            // once and the request is never processed.
            if (request.Client?.AuthenticationMode == SPAuthenticationMode.Federated)
            {
                // SendAsync waits until the buffer accepts or declines the request.
                bool success = await _showResultsInBrowserQueue.SendAsync(request);

                // A declined request never reaches ProcessRequestAsync, so its result is set here;
                // without this the await below would never finish.
                if (!success)
                {
                    request.Completion.TrySetResult(false);
                }
                // Finishes when ProcessRequestAsync sets the result for this request, which may be
                // after earlier queued requests have run.
                bool result = await request.Completion.Task;
                return result;
            }

            return false;
        }

        /// <summary>
        /// Follows the same path as the overload above, but the callback decides the branch taken
        /// in ProcessRequestAsync.
        /// </summary>
        public async Task<bool> EnqueueAsync(ConnectorBase connector, Action callback)
        {
            SearchRequest request = new SearchRequest(connector, callback);

            if (request.Client?.AuthenticationMode == SPAuthenticationMode.Federated)
            {
                bool success = await _showResultsInBrowserQueue.SendAsync(request);

                if (!success)
                {
                    request.Completion.TrySetResult(false);
                }
                bool result = await request.Completion.Task;
                return result;
            }

            return false;
        }

        /// <summary>
        /// Returns true only when both the client and the target exist and their site ids are
        /// equal; a null client or target, or a lookup that throws, gives false.
        /// </summary>
        private bool IsSameSite(SearchRequest request)
        {
            try
            {
                if (request.Client != null && request.Target != null)
                {
                    Guid selectedSiteId = request.Client.Transport.SiteId;
                    return selectedSiteId.Equals(request.Target.SiteId);
                }
            }
            catch (Exception ex)
            {
                // A failed lookup is logged and treated as a different site, so
                // ProcessRequestAsync then runs the callback with no availability check.
                LogHost.GetLogger().WriteError(Guid.Empty, Resources.ResourceStrings.SearchQueueCategory(), Resources.ResourceStrings.IsSameSiteMethod(), new string[] { ex.Message });
            }

            return false;
        }

        /// <summary>
        /// The callback runs only after CheckAuthenticationAsync returns true. A callback exception
        /// is caught and logged and the result is false, so the exception never reaches the action
        /// block.
        /// </summary>
        private async Task<bool> InvokeCallbackAsync(SearchRequest request)
        {
            try
            {
                if (await CheckAuthenticationAsync(request.Connector))
                {
                    // With a null callback this still returns true once the check passes, but
                    // ProcessRequestAsync only calls this method when a callback is set.
                    request.Callback?.Invoke();
                    return true;
                }
            }
            catch (Exception ex)
            {
                LogHost.GetLogger().WriteError(Guid.Empty, Resources.ResourceStrings.SearchQueueCategory(), Resources.ResourceStrings.InvokeCallbackAsyncMethod(), new string[] { ex.Message });
            }
            return false;
        }

        /// <summary>
        /// Runs the callback with no availability check. Gives false when there is no callback or
        /// when it throws; the exception is logged.
        /// </summary>
        private bool InvokeCallback(SearchRequest request)
        {
            try
            {
                if (request.Callback != null)
                {
                    request.Callback();
                    return true;
                }
            }
            catch (Exception ex)
            {
                LogHost.GetLogger().WriteError(Guid.Empty, Resources.ResourceStrings.SearchQueueCategory(), Resources.ResourceStrings.InvokeCallbackMethod(), new string[] { ex.Message });
            }

            return false;
        }

        /// <summary>
        /// Gives false for a null connector, for a connector that is not a SharePointClient, or
        /// when the availability call throws.
        /// </summary>
        private async Task<bool> CheckAuthenticationAsync(ConnectorBase connector)
        {
            if (connector != null)
            {
                try
                {
                    SharePointClient client = connector as SharePointClient;
                    if (client != null)
                    {
                        bool available = await client.IsAvailableAsync();
                        // The outcome is logged at warning level whether or not the check passed.
                        LogHost.GetLogger().WriteWarning(Guid.Empty, Resources.ResourceStrings.SearchQueueCategory(), Resources.ResourceStrings.CheckAuthenticationMethod(),
                            new string[] { available ? Resources.ResourceStrings.AuthenticationSucceeded() : Resources.ResourceStrings.AuthenticationFailed() });
                        return available;
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, Resources.ResourceStrings.SearchQueueCategory(), Resources.ResourceStrings.CheckAuthenticationMethod(), new string[] { ex.Message });
                }
            }

            return false;
        }

        /// <summary>
        /// Delegate of the action block; every exception is caught here, so a failing request does
        /// not fault the block and stop later requests.
        /// </summary>
        private async Task ProcessRequestAsync(SearchRequest request)
        {
            // Stays false unless a branch below sets it, so an exception is reported to the caller
            // as false.
            bool result = false;
            try
            {
                // Example: client site A with target site A and a callback gives a callback after
                // the check. Target site B gives the callback at once with no check.
                if (IsSameSite(request))
                {
                    // Without a callback, the result is just whether the connector's client is
                    // available.
                    if (request.Callback == null)
                    {
                        result = await CheckAuthenticationAsync(request.Connector);
                        LogHost.GetLogger().WriteLine(Guid.Empty, Resources.ResourceStrings.ProcessRequestCategory(), Resources.ResourceStrings.ProcessRequestMethod(),
                            new string[] { result ? Resources.ResourceStrings.RequestAuthenticated() : Resources.ResourceStrings.RequestNotAuthenticated() });
                    }
                    else
                    {
                        result = await InvokeCallbackAsync(request);
                        LogHost.GetLogger().WriteLine(Guid.Empty, Resources.ResourceStrings.ProcessRequestCategory(), Resources.ResourceStrings.ProcessRequestMethod(),
                            new string[] { result ? Resources.ResourceStrings.CallbackCompleted() : Resources.ResourceStrings.CallbackFailed() });
                    }
                }
                else
                {
                    // On a site mismatch the result comes from running the callback alone, so a
                    // non-null callback that does not throw gives true; the mismatch message is
                    // logged either way.
                    result = InvokeCallback(request);
                    LogHost.GetLogger().WriteLine(Guid.Empty, Resources.ResourceStrings.ProcessRequestCategory(), Resources.ResourceStrings.ProcessRequestMethod(),
                        new string[] { Resources.ResourceStrings.SiteMismatch() });
                }
            }
            catch (Exception ex)
            {
                LogHost.GetLogger().WriteError(Guid.Empty, Resources.ResourceStrings.ProcessRequestCategory(), Resources.ResourceStrings.ProcessRequestMethod(), new string[] { ex.Message });
            }
            finally
            {
                // In finally so the caller's awaited Completion finishes on every path;
                // TrySetResult does nothing if a result was already set.
                request.Completion.TrySetResult(result);
            }
        }
    }

    /// <summary>
    /// Holds paging, filtering and result-type settings for a search, with a method that gives the
    /// display label for the result type.
    /// </summary>
    public class SearchResultOptions
    {
        private readonly SharePointWeb _web;
        private readonly SearchSchemaLoader _schemaLoader;
        public long startIndex = 0;
        public long pageSize = 0;
        public bool includeHidden = false;
        public bool includeSubSites = false;
        public bool includeDuplicates = false;
        public bool trimDuplicates = false;
        public Pelvera.SharePoint.Core.SearchResultType resultType = Pelvera.SharePoint.Core.SearchResultType.AllDocuments;
        public string queryText = string.Empty;

        public SearchResultOptions(SharePointWeb web, SearchSchemaLoader schemaLoader)
        {
            _web = web;
            _schemaLoader = schemaLoader;
        }

        /// <summary>
        /// Maps resultType to its resource-string label; a value with no case here gives an empty
        /// string.
        /// </summary>
        public string GetResultTypeLabel()
        {
            string listType = string.Empty;

            switch (resultType)
            {
                case SearchResultType.Announcements:
                    listType = Resources.ResourceStrings.AnnouncementsLabel();
                    break;
                case SearchResultType.Contacts:
                    listType = Resources.ResourceStrings.ContactsLabel();
                    break;
                case SearchResultType.GenericList:
                    listType = Resources.ResourceStrings.GenericListLabel();
                    break;
                case SearchResultType.DocumentLibrary:
                    listType = Resources.ResourceStrings.DocumentLibraryLabel();
                    break;
                case SearchResultType.DataConnectionLibrary:
                    listType = Resources.ResourceStrings.DataConnectionLibraryLabel();
                    break;
                case SearchResultType.DiscussionBoard:
                    listType = Resources.ResourceStrings.DiscussionBoardLabel();
                    break;
                case SearchResultType.AllDocuments:
                    listType = Resources.ResourceStrings.AllDocumentsLabel();
                    break;
                case SearchResultType.Events:
                    listType = Resources.ResourceStrings.EventsLabel();
                    break;
                case SearchResultType.ExcelDocuments:
                    listType = Resources.ResourceStrings.ExcelDocumentsLabel();
                    break;
                case SearchResultType.FormLibrary:
                    listType = Resources.ResourceStrings.FormLibraryLabel();
                    break;
                case SearchResultType.Issues:
                    listType = Resources.ResourceStrings.IssuesLabel();
                    break;
                case SearchResultType.KPIList:
                    listType = Resources.ResourceStrings.KpiListLabel();
                    break;
                case SearchResultType.Links:
                    listType = Resources.ResourceStrings.LinksLabel();
                    break;
                case SearchResultType.PictureLibrary:
                    listType = Resources.ResourceStrings.PictureLibraryLabel();
                    break;
                case SearchResultType.PowerPointPresentation:
                    listType = Resources.ResourceStrings.PowerPointPresentationLabel();
                    break;
                case SearchResultType.ProjectTasks:
                    listType = Resources.ResourceStrings.ProjectTasksLabel();
                    break;
                case SearchResultType.Report:
                    listType = Resources.ResourceStrings.ReportLabel();
                    break;
                case SearchResultType.Survey:
                    listType = Resources.ResourceStrings.SurveyLabel();
                    break;
                case SearchResultType.Tasks:
                    listType = Resources.ResourceStrings.TasksLabel();
                    break;
                case SearchResultType.WikiPageLibrary:
                    listType = Resources.ResourceStrings.WikiPageLibraryLabel();
                    break;
                case SearchResultType.WordDocuments:
                    listType = Resources.ResourceStrings.WordDocumentsLabel();
                    break;
            }

            // Empty when resultType matched no case.
            return listType;
        }
    }

    /// <summary>
    /// Represents search options for searching list items of a SharePoint web site.
    /// </summary>
    public class SearchQueryBuilder3
    {
        private readonly SharePointWeb _web;
        private readonly SearchSchemaLoader _schemaLoader;
        public System.Net.ICredentials credentials;
        public string baseQuery;
        public string queryTemplate;
        /// <summary>
        /// Read by GetResultTypeLabel; it is not initialised, so it starts at the enum's first
        /// member, AllDocuments.
        /// </summary>
        public SearchQueryBuilder3.SearchResultType resultType;
        public StringBuilder queryBuilder;
        public string queryString;
        /// <summary>
        /// Default page size for BuildQuery: 100 rows.
        /// </summary>
        public long rowLimit = 100;
        /// <summary>
        /// Default first row for BuildQuery: 1.
        /// </summary>
        public long startRow = 1;
        public bool enableStemming = false;
        public bool showSnippets = true;
        public bool includeSubSites = true;
        public bool includeDeletedItems = true;
        public bool allowRefinement = true;
        public bool enableQueryRules = true;
        public bool returnDuplicates = true;
        public bool enablePhonetic = false;
        public bool includeAllVersions = false;
        public bool enableSpellingCorrection = false;
        public bool bypassCache = false;
        public string sortProperty = string.Empty;
        /// <summary>
        /// A separate field from resultType; GetResultTypeLabel reads resultType, not this one.
        /// </summary>
        public SearchQueryBuilder3.SearchResultType resultKind = SearchQueryBuilder3.SearchResultType.AllDocuments;
        public string refinementFilter = string.Empty;
        public string sortDirection = string.Empty;
        public string contentClass = string.Empty;
        public string siteScope = string.Empty;
        public string scopeUrl = string.Empty;


        public SearchQueryBuilder3(SharePointWeb web, SearchSchemaLoader schemaLoader)
        {
            _web = web;
            _schemaLoader = schemaLoader;
        }

        /// <summary>
        /// Builds the query text in queryBuilder: base query, separator, then start row, row limit
        /// and the stemming, sub-site and snippet flags. queryString is not set here.
        /// </summary>
        private void BuildQuery()
        {
            try
            {
                // A new builder on each call, so calling this again replaces the earlier text
                // rather than appending to it.
                queryBuilder = new StringBuilder();
                queryBuilder.Append(baseQuery);
                queryBuilder.Append(Resources.ResourceStrings.QuerySeparator());
                queryBuilder.Append(Resources.ResourceStrings.StartRowPrefix() + startRow); //Start Row option value append with Query Text
                queryBuilder.Append(Resources.ResourceStrings.RowLimitPrefix() + rowLimit);
                // AppendFormat writes a bool as True or False; a malformed format string throws
                // FormatException, which is logged below.
                queryBuilder.AppendFormat(Resources.ResourceStrings.EnableStemmingFormat(), enableStemming); //Enable Stemming option value append with Query Text
                queryBuilder.AppendFormat(Resources.ResourceStrings.IncludeSubSitesFormat(), includeSubSites);
                queryBuilder.AppendFormat(Resources.ResourceStrings.ShowSnippetsFormat(), showSnippets);
            }
            catch (Exception ex)
            {
                // A failure leaves queryBuilder holding whatever was appended before the
                // exception.
                LogHost.GetLogger().WriteError(Guid.Empty, Resources.ResourceStrings.QueryBuilderCategory(), Resources.ResourceStrings.BuildQueryMethod(), new string[] { ex.Message });

            }
        }

        //Converts the search type to appropriate form to be shown in status allert messages
        public string GetResultTypeLabel()
        {
            string listType = string.Empty;

            // Some labels differ from those in SearchResultOptions: AllDocuments, Excel,
            // PowerPoint and Word use shorter resource strings.
            switch (resultType)
            {
                case SearchQueryBuilder3.SearchResultType.Announcements:
                    listType = Resources.ResourceStrings.AnnouncementsLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.Contacts:
                    listType = Resources.ResourceStrings.ContactsLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.GenericList:
                    listType = Resources.ResourceStrings.GenericListLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.DocumentLibrary:
                    listType = Resources.ResourceStrings.DocumentLibraryLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.DataConnectionLibrary:
                    listType = Resources.ResourceStrings.DataConnectionLibraryLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.DiscussionBoard:
                    listType = Resources.ResourceStrings.DiscussionBoardLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.AllDocuments:
                    listType = Resources.ResourceStrings.DocumentsLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.Events:
                    listType = Resources.ResourceStrings.EventsLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.ExcelDocuments:
                    listType = Resources.ResourceStrings.ExcelLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.FormLibrary:
                    listType = Resources.ResourceStrings.FormLibraryLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.Issues:
                    listType = Resources.ResourceStrings.IssuesLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.KPIList:
                    listType = Resources.ResourceStrings.KpiListLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.Links:
                    listType = Resources.ResourceStrings.LinksLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.PictureLibrary:
                    listType = Resources.ResourceStrings.PictureLibraryLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.PowerPointPresentation:
                    listType = Resources.ResourceStrings.PowerPointLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.ProjectTasks:
                    listType = Resources.ResourceStrings.ProjectTasksLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.Report:
                    listType = Resources.ResourceStrings.ReportLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.Survey:
                    listType = Resources.ResourceStrings.SurveyLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.Tasks:
                    listType = Resources.ResourceStrings.TasksLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.WikiPageLibrary:
                    listType = Resources.ResourceStrings.WikiPageLibraryLabel();
                    break;
                case SearchQueryBuilder3.SearchResultType.WordDocuments:
                    listType = Resources.ResourceStrings.WordLabel();
                    break;
            }

            // Empty for AllResults, which has no case above, and for any value outside the enum.
            return listType;
        }
        /// <summary>
        /// Values are implicit, starting at 0 for AllDocuments in declaration order, so inserting a
        /// member changes the numeric value of each member after it.
        /// </summary>
        public enum SearchResultType
        {

            AllDocuments,

            WordDocuments,

            ExcelDocuments,

            PowerPointPresentation,

            Contacts,

            DataConnectionLibrary,

            DocumentLibrary,

            PictureLibrary,

            FormLibrary,

            Events,

            GenericList,

            Announcements,

            Links,

            Survey,

            DiscussionBoard,

            WikiPageLibrary,

            Issues,

            KPIList,

            Report,

            Tasks,

            ProjectTasks,

            /// <summary>
            /// Has no label in GetResultTypeLabel.
            /// </summary>
            AllResults,
        }
    }

    /// <summary>
    /// Holds the same paging, filter and result-type fields as SearchResultOptions, without a label
    /// method.
    /// </summary>
    public class RefinementOptions
    {
        private readonly SharePointWeb _web;
        private readonly SearchSchemaLoader _schemaLoader;
        public long startIndex = 0;
        public long pageSize = 0;
        public bool includeHidden = false;
        public bool includeSubSites = false;
        public bool includeDuplicates = false;
        public bool trimDuplicates = false;
        public Pelvera.SharePoint.Core.SearchResultType resultType = Pelvera.SharePoint.Core.SearchResultType.AllDocuments;
        public string queryText = string.Empty;

        public RefinementOptions(SharePointWeb web, SearchSchemaLoader schemaLoader)
        {
            _web = web;
            _schemaLoader = schemaLoader;
        }
    }

    /// <summary>
    /// Holds the same field set and defaults as RefinementOptions.
    /// </summary>
    public class SearchContextOptions
    {
        private readonly SharePointWeb _web;
        private readonly SearchSchemaLoader _schemaLoader;
        public long startIndex = 0;
        public long pageSize = 0;
        public bool includeHidden = false;
        public bool includeSubSites = false;
        public bool includeDuplicates = false;
        public bool trimDuplicates = false;
        public Pelvera.SharePoint.Core.SearchResultType resultType = Pelvera.SharePoint.Core.SearchResultType.AllDocuments;
        public string queryText = string.Empty;

        public SearchContextOptions(SharePointWeb web, SearchSchemaLoader schemaLoader)
        {
            _web = web;
            _schemaLoader = schemaLoader;
        }
    }
}
