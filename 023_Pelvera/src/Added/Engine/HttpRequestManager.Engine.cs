// What the list updater engine asks of its destination's request manager (032's HttpRequestManager, the engine's
// RequestManager): the API and cookie settings of a new connection (TaskRunnerCore.UpdateProcess), the walk of a folder's entries
// that its request handlers collect (TaskRunner.Core's ProcessSPData, TaskRunnerCore.Formulas's SubmitClientRequest, handlers
// in TaskRunnerCore.RequestHandlers), the stop a handler asks for once the run may not go on (PrepareFilter) and the cancel of the
// run (TaskRunnerCore.RunTask's RequestReceiver), the web of the destination list (TaskRunnerCore.RunTask's GetListData, over
// 032's Connect) and the per-site folder the manager logs its collects into (SetLogFolder). 032 (VB, a lower layer)
// can't see the engine's handler contracts, so these stand here as extension methods; the folder's entries are read
// through the client library (the CSOM stand-in).
// Missing from the first commit.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net;
using System.Runtime.CompilerServices;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class HttpRequestManagerEngine
    {
        // The request types whose collect a handler stopped, per request manager.
        private static readonly ConditionalWeakTable<HttpRequestManager, HashSet<RequestType>> _stopped = new ConditionalWeakTable<HttpRequestManager, HashSet<RequestType>>();

        // The folder each request manager logs its collects into (the run's folder of the site).
        private static readonly ConditionalWeakTable<HttpRequestManager, string> _logFolders = new ConditionalWeakTable<HttpRequestManager, string>();

        public static void SetLogFolder(this HttpRequestManager requestManager, string logFolder)
        {
            _logFolders.Remove(requestManager);
            _logFolders.Add(requestManager, logFolder);
        }

        public static void SetCsomApiOption(this HttpRequestManager requestManager, bool useCsomApi)
        {
            requestManager.UseCsomApi = useCsomApi;
        }

        public static void SetCookieContainer(this HttpRequestManager requestManager, CookieContainer cookieContainer)
        {
            requestManager.CookieContainer = cookieContainer;
        }

        /// <summary>Stops the collect that hands out entries of this type (GetListItem: items, GetListFolder: folders).</summary>
        public static void PrepareFilter(this HttpRequestManager requestManager, RequestType requestType)
        {
            HashSet<RequestType> stopped = _stopped.GetValue(requestManager, key => new HashSet<RequestType>());
            lock (stopped)
            {
                stopped.Add(requestType);
            }
        }

        /// <summary>Told that the run is cancelled: every collect in progress stops, and so do the manager's own requests.</summary>
        public static void RequestReceiver(this HttpRequestManager requestManager, RequestType requestType, object sender, object args)
        {
            requestManager.PrepareFilter(RequestType.GetListItem);
            requestManager.PrepareFilter(RequestType.GetListFolder);
            requestManager.CancelRequest(requestType);
        }

        public static void SubmitClientRequest(this HttpRequestManager requestManager, RequestType requestType, object requestHandler, bool usingResumedRequest)
        {
            requestManager.ProcessSPData(requestType, requestHandler, usingResumedRequest, string.Empty);
        }

        /// <summary>
        /// Reads the entries (items and folders) directly below the handler's folder of its list, narrowed by the
        /// handler's view query, and hands each to the handler as a ListItemResult; the handler is told when the
        /// collect starts and how it ends. A failure ends the collect as an error and goes on to the caller.
        /// </summary>
        public static void ProcessSPData(this HttpRequestManager requestManager, RequestType requestType, object requestHandler, bool usingResumedRequest, string localCachingPath)
        {
            ITaskFolderRequestHandler request = (ITaskFolderRequestHandler)requestHandler;
            IListItemCollectHandler collector = requestHandler as IListItemCollectHandler;
            IListItemCollectStateHandler stateHandler = requestHandler as IListItemCollectStateHandler;
            RequestType filter = requestType == RequestType.EnumerateFolders ? RequestType.GetListFolder : RequestType.GetListItem;
            HashSet<RequestType> stopped = _stopped.GetValue(requestManager, key => new HashSet<RequestType>());
            ListItemCollectState endState = ListItemCollectState.EndByComplete;
            int collected = 0;

            request.OnPrepareCollect(0);
            if (stateHandler != null)
            {
                stateHandler.OnPrepareCollect();
            }
            try
            {
                Csom.ClientContext context = requestManager.CreateClientContext(request.Url);
                Csom.List list = context.Web.Lists.GetById(request.ListGuid);
                Csom.ListItemCollection items = list.GetItems(new Csom.CamlQuery
                {
                    FolderServerRelativeUrl = FolderServerRelativeUrl(request.Url, request.RelativeUrl),
                    ViewXml = ViewXml(request.ViewQuery)
                });
                context.Load(items);
                context.ExecuteQuery();

                foreach (Csom.ListItem item in items)
                {
                    lock (stopped)
                    {
                        if (stopped.Contains(filter))
                        {
                            endState = ListItemCollectState.EndByCancel;
                            break;
                        }
                    }
                    bool isFolder = item.FileSystemObjectType == Csom.FileSystemObjectType.Folder;
                    if (request.CollectFolderOnly && !isFolder)
                    {
                        continue;
                    }
                    if (collector != null)
                    {
                        collector.OnCollect(ToResult(item, isFolder));
                    }
                    collected++;
                }
            }
            catch
            {
                endState = ListItemCollectState.EndByError;
                throw;
            }
            finally
            {
                lock (stopped)
                {
                    stopped.Remove(filter);
                }
                if (stateHandler != null)
                {
                    stateHandler.OnEndCollect(endState);
                }
                request.OnEndCollect();
                Log(requestManager, requestType, request.Url + request.RelativeUrl, collected, endState);
            }
        }

        /// <summary>One line per collect in the manager's log folder, when one is set: the request, folder, entries handed on and end.</summary>
        private static void Log(HttpRequestManager requestManager, RequestType requestType, string folderUrl, int collected, ListItemCollectState endState)
        {
            string logFolder;
            if (_logFolders.TryGetValue(requestManager, out logFolder) && System.IO.Directory.Exists(logFolder))
            {
                System.IO.File.AppendAllText(System.IO.Path.Combine(logFolder, "Requests.log"), string.Join("\t", DateTime.Now.ToString("s", CultureInfo.InvariantCulture), requestType.ToString(), folderUrl, collected.ToString(CultureInfo.InvariantCulture), endState.ToString()) + Environment.NewLine);
            }
        }

        private static ListItemResult ToResult(Csom.ListItem item, bool isFolder)
        {
            object childCount;
            item.FieldValues.TryGetValue("ItemChildCount", out childCount);
            return new ListItemResult
            {
                ServerRelativeUrl = Convert.ToString(item["FileRef"], CultureInfo.InvariantCulture),
                CurrentFolder = Convert.ToString(item["FileDirRef"], CultureInfo.InvariantCulture),
                IsFolder = isFolder,
                ContentCount = Convert.ToString(childCount ?? 0, CultureInfo.InvariantCulture)
            };
        }

        /// <summary>The folder as a server-relative URL: a URL relative to the web is put below the web's path.</summary>
        private static string FolderServerRelativeUrl(string webUrl, string relativeUrl)
        {
            if (string.IsNullOrEmpty(relativeUrl))
            {
                return null;
            }
            string webPath = new Uri(webUrl).AbsolutePath.TrimEnd('/');
            if (webPath.Length > 0 && (relativeUrl.Equals(webPath, StringComparison.OrdinalIgnoreCase) || relativeUrl.StartsWith(webPath + "/", StringComparison.OrdinalIgnoreCase)))
            {
                return relativeUrl;
            }
            return webPath + "/" + relativeUrl.TrimStart('/');
        }

        /// <summary>The handler's query (a CAML Where, or a whole Query element) in a view of the folder's own entries.</summary>
        private static string ViewXml(Pelvera.DMS.AllList.DListQuery viewQuery)
        {
            string query = viewQuery == null ? null : viewQuery.Query;
            string body = string.Empty;
            if (!string.IsNullOrWhiteSpace(query) && query.TrimStart().StartsWith("<", StringComparison.Ordinal))
            {
                body = query.TrimStart().StartsWith("<Query", StringComparison.OrdinalIgnoreCase) ? query : "<Query>" + query + "</Query>";
            }
            if (viewQuery != null && viewQuery.RowLimit > 0)
            {
                body += "<RowLimit>" + viewQuery.RowLimit.ToString(CultureInfo.InvariantCulture) + "</RowLimit>";
            }
            return "<View>" + body + "</View>";
        }
    }
}
