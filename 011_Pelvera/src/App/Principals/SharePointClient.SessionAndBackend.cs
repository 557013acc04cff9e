/*
 * Defines how a SharePointClient connects to a site and resolves which site address it works
 * against. ConnectAsync builds an HttpClientHandler from credentials or cookies and hands it to
 * CreateAsync, and HttpSession is the HttpClient that keeps that handler behind a
 * ProgressMessageHandler. Backend.MountAsync rebases the client's BaseAddress on the
 * server-relative address that GetServerRelativeUrlAsync finds, loads the web and the site admin
 * data, and leaves the results in its fields. DefaultSiteContext finds addresses by walking from a
 * page address up through its parents until a response yields one, and it adds list details from
 * the session options after the base mount succeeds.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Http.Handlers;
using System.Threading;
using System.Threading.Tasks;
using System.Web.Services.Protocols;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core.Utilities;
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    /// <summary>
    /// Represents the client context of the current site (Web) collection.
    /// </summary>
    public partial class SharePointClient : ISoapRequestConfigurator, System.IDisposable
    {
        /// <summary>
        /// HttpClient that runs every request through the given progress handler and also keeps
        /// that handler's inner HttpClientHandler, so callers can read credentials and cookies
        /// without rebuilding the handler chain.
        /// </summary>
        sealed internal class HttpSession : HttpClient
        {
            // Fields and properties.
            private readonly Guid instanceId;
            /// <summary>
            /// The client that created this session, returned by Owner.
            /// </summary>
            private readonly SharePointClient owner;
            internal System.Net.Http.HttpClientHandler clientHandler = null;
            internal ProgressMessageHandler progressHandler = null;

            // Constructors.
            internal HttpSession(SharePointClient client, Uri baseAddress, ProgressMessageHandler handler) : base(handler)
            {
                BaseAddress = baseAddress;
                // The 30-minute timeout replaces HttpClient's default and applies to every request
                // sent through this session.
                Timeout = TimeSpan.FromMinutes(30);

                // A new GUID per instance, so two sessions never share a ClientId.
                instanceId = Guid.NewGuid();
                owner = client;
                progressHandler = handler;

                // The progress handler's InnerHandler must already be an HttpClientHandler; any
                // other type makes this cast throw and the constructor fails.
                clientHandler = (HttpClientHandler)progressHandler.InnerHandler;
            }

            // Properties.
            public Guid ClientId
            {
                get
                {
                    return instanceId;
                }
            }

            public SharePointClient Owner
            {
                get
                {
                    return owner;
                }
            }
        }

        /// <summary>
        /// The handler here carries only the given credentials, with no cookie container set; the
        /// URL and mode go to CreateAsync unchanged.
        /// </summary>
        public static Task<SharePointClient> ConnectAsync(string url, SPAuthenticationMode mode, ICredentials credentials)
        {
            System.Net.Http.HttpClientHandler handler = new System.Net.Http.HttpClientHandler
            {
                Credentials = credentials
            };

            return CreateAsync(url, mode, handler);
        }

        /// <summary>
        /// Cookie-based counterpart of the credentials overload: the handler gets the given
        /// container and no credentials.
        /// </summary>
        public static Task<SharePointClient> ConnectAsync(string url, SPAuthenticationMode mode, System.Net.CookieContainer cookies)
        {
            System.Net.Http.HttpClientHandler handler = new System.Net.Http.HttpClientHandler
            {
                CookieContainer = cookies
            };

            return CreateAsync(url, mode, handler);
        }

        /// <summary>
        /// Lets SOAP proxies reuse the HTTP handler's authentication, so both channels send the
        /// same credentials and cookies.
        /// </summary>
        public void Configure(SoapHttpClientProtocol protocol)
        {
            protocol.Credentials = ClientHandler.Credentials;
            // The container is copied only when the handler has one, so a proxy's own container
            // stays in place for credential-only connections.
            if (ClientHandler.CookieContainer != null) protocol.CookieContainer = ClientHandler.CookieContainer;
        }

        public void Configure(WebRequest request)
        {
            // Adds one header whose value depends on includeFormsAuthHeaders; both the name and
            // the two values come from resource strings.
            request.Headers.Add(ResourceStrings.ead(), includeFormsAuthHeaders ? ResourceStrings.eaf() : ResourceStrings.eae());
        }

        /// <summary>
        /// Holds the result of mounting a site: the web, the site admin manager and the list
        /// details. Subclasses supply how a page address becomes a server-relative address and how
        /// a web is found.
        /// </summary>
        private abstract class Backend
        {
            // Fields and properties.
            protected internal SharePointWeb Web;
            protected internal SiteAdminManager Lists;
            protected internal string Title;
            protected internal string Location;
            protected internal int ItemCount;
            protected internal bool IsEnabled;
            protected internal bool IsSameSite;
            /// <summary>
            /// Created in the constructor and loaded on first use; because LoadContextAsync logs
            /// and returns null on failure, the loaded value can be null.
            /// </summary>
            protected internal LazyTask<UserDirectory> LazyContext;
            protected readonly SharePointClient Session;

            // Methods.
            protected internal abstract Task<SharePointWeb> GetWebAsync(string url);

            protected abstract Task<string> GetServerRelativeUrlAsync(string pageUrl);

            // Constructors.
            protected Backend(SharePointClient client)
            {
                Session = client;
                // The directory is not loaded here; PublicationOnly is passed as the thread-safety
                // mode, and LoadContextAsync runs only when LazyContext is first used.
                LazyContext = new LazyTask<UserDirectory>(new System.Func<Task<UserDirectory>>(() => LoadContextAsync()), System.Threading.LazyThreadSafetyMode.PublicationOnly);
            }

            // Methods.
            protected internal virtual async Task<bool> MountAsync()
            {
                bool succeeded = false;
                try
                {
                    // A log line is written before mounting only when the session uses the SOAP
                    // handler type.
                    if (Session.ApiHandlerType2 == WebApiHandlerType.Soap) LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.ejo(), new string[] { ResourceStrings.eyl() });

                    // The full base address is sent so the subclass can work upward from it; a
                    // null or blank result leaves BaseAddress as it is.
                    string relativeUrl = await GetServerRelativeUrlAsync(Session.BaseAddress.AbsoluteUri);

                    if (!string.IsNullOrWhiteSpace(relativeUrl))
                    {
                        string authority = Session.BaseAddress.GetLeftPart(UriPartial.Authority);
                        Session.BaseAddress = new Uri(authority + relativeUrl);
                    }

                    Web = new SharePointWeb(Session, Session.BaseAddress);
                    // Web must be loaded before the comparison below, because its Url comes from
                    // the server.
                    await Web.LoadAsync();

                    if (Session.BaseAddress != new Uri(Web.Url))
                    {
                        // A difference between the requested address and the web's own Url is only
                        // traced; BaseAddress is not changed to match it.
                        LogHost.Trace(new Action(ReportBaseAddressChange));
                    }

                    Lists = new SiteAdminManager(Session);
                    await Lists.InitializeAsync().ConfigureAwait(false);

                    // The comparison ignores case, so /Sites/A and /sites/a count as the same
                    // site.
                    IsSameSite = string.Equals(Web.ServerRelativeUrl, Lists.SitePath, StringComparison.InvariantCultureIgnoreCase);

                    succeeded = true;
                }
                catch (Exception ex)
                {
                    // Any failure is logged and the method returns false; fields set before the
                    // failing step, including a rewritten BaseAddress, keep their values.
                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.ejo(), new string[] { ex.Message });
                }

                return succeeded;
            }

            /// <summary>
            /// Runs once through LazyContext; on failure it logs and returns null, so callers of
            /// LazyContext must allow a null directory.
            /// </summary>
            private async Task<UserDirectory> LoadContextAsync()
            {
                try
                {
                    UserDirectory directory = new UserDirectory(Session);
                    await directory.LoadDirectoryAsync();
                    return directory;
                }
                catch (Exception ex)
                {
                    LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.eyj(), ResourceStrings.eyk(), new string[] { ex.Message });
                }
                return null;
            }

            /// <summary>
            /// Logs the changed base address next to the web's own Url.
            /// </summary>
            private void ReportBaseAddressChange() => LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.ejo(), new string[] { ResourceStrings.fpv(), Session.BaseAddress.ToString(), Web.Url });
        }

        private sealed partial class DefaultSiteContext : Backend
        {
            // Constructors.
            internal DefaultSiteContext(SharePointClient client) : base(client)
            {
            }

            // Methods.
            protected internal override async Task<SharePointWeb> GetWebAsync(string url)
            {
                // Only supported responses assign web, so if a later, deeper parent fails, the web
                // from an earlier supported response is still returned.
                SharePointWeb web = null;

                string serverRelativeUrl = null;

                var state = new UrlState
                {
                    ResolvedUrl = NormalizeUrl(url)
                };

                // Walks from the normalized address up through its parents. It stops when a
                // response gives a non-empty server-relative address, when the server answers 401,
                // or when TryGetParentUrl finds no parent. Example: /sites/a/b gets a 404, the
                // walk moves to /sites/a, and that response gives /sites/a, so the loop ends.
                do
                {
                    string requestUrl = string.Format(ResourceStrings.eyb(), state.ResolvedUrl);

                    // ResponseHeadersRead lets the status and content type be checked before the
                    // body is read; exceptions from the request are not caught here and reach the
                    // caller.
                    using (HttpResponseMessage response = await Session.SendRequestAsync(requestUrl, HttpCompletionOption.ResponseHeadersRead, System.Threading.CancellationToken.None))
                    {
                        if (response.IsSuccessStatusCode)
                        {
                            if (IsSupportedContent(response.Content))
                            {
                                using (Stream stream = await response.Content.ReadAsStreamAsync())
                                {
                                    System.Xml.XPath.XPathDocument document = new System.Xml.XPath.XPathDocument(stream);
                                    var navigator = document.CreateNavigator().SelectSingleNode(ResourceStrings.ejz(), DefaultNamespaces);

                                    web = new SharePointWeb(Session, navigator);
                                    serverRelativeUrl = web.ServerRelativeUrl;
                                }

                                // A supported body with an empty server-relative address moves the
                                // walk to the parent; with no parent left, the loop ends and that
                                // web is returned.
                                if (string.IsNullOrEmpty(serverRelativeUrl) && !TryGetParentUrl(state.ResolvedUrl, out state.ResolvedUrl)) break;
                            }
                            else
                            {
                                // The response body is read only when this LogHost check is true,
                                // so an unsupported body is not downloaded when nothing will log
                                // it.
                                if (LogHost.__n7f50ac114eff9602fa8c262e())
                                {
                                    var warning = new FetchWarningLogger
                                    {
                                        UrlHolder = state
                                    };
                                    string body = await response.Content.ReadAsStringAsync();
                                    warning.ResponseBody = body;

                                    LogHost.Trace(new Action(warning.LogFetchWarning));
                                }

                                // An unsupported content type is treated like a failed request and
                                // the walk moves to the parent address. A supported body that
                                // yields an empty server-relative address also moves the walk to
                                // the parent address.
                                if (!TryGetParentUrl(state.ResolvedUrl, out state.ResolvedUrl)) break;
                            }
                        }
                        else
                        {
                            LogHost.GetActiveLogWriter().WriteWarning(Guid.Empty, ResourceStrings.eyd(), ResourceStrings.eyi(), new string[] { state.ResolvedUrl, response.StatusCode.ToString(), response.ReasonPhrase });

                            // A 401 ends the walk at once, since parent addresses on the same
                            // server would most likely be refused the same way.
                            if (response.StatusCode == HttpStatusCode.Unauthorized) break;

                            if (!TryGetParentUrl(state.ResolvedUrl, out state.ResolvedUrl)) break;
                        }
                    }
                }
                while (string.IsNullOrEmpty(serverRelativeUrl));

                return web;
            }

            /// <summary>
            /// Extends the base mount with list details, and succeeds only when the base mount
            /// succeeded and Session.Options is set; without options it returns false even after a
            /// good base mount.
            /// </summary>
            protected internal override async Task<bool> MountAsync()
            {
                bool succeeded = false;
                try
                {
                    bool mounted = await base.MountAsync();

                    if (mounted)
                    {
                        if (Session.Options != null)
                        {
                            // Trailing slashes are trimmed before formatting, so /sites/a/ and
                            // /sites/a give the same request address.
                            System.Xml.XPath.XPathDocument document = await Session.LoadXmlDocumentAsync(string.Format(ResourceStrings.eyg(), Session.Options.ServerRelativeUrl.TrimEnd(new char[] { '/' })), System.Threading.CancellationToken.None);

                            var navigator = document.CreateNavigator().SelectSingleNode(ResourceStrings.ejz(), DefaultNamespaces);

                            // Each value is looked up under the node selected above and passed
                            // through XPathExtensions.RequireNavigator with its own resource
                            // string; an exception at any step goes to the catch below and the
                            // mount returns false.
                            ItemCount = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.ҹ(), DefaultNamespaces), ResourceStrings.dyp()).ValueAsInt;

                            IsEnabled = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.eyh(), DefaultNamespaces), ResourceStrings.dyt()).ValueAsBoolean;

                            Title = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.dza(), DefaultNamespaces), ResourceStrings.dyr()).Value;

                            Location = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.dzb(), DefaultNamespaces), ResourceStrings.dyv()).Value;

                            succeeded = true;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Fields assigned before the failure, such as ItemCount, keep their values
                    // even though the method returns false.
                    LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.ejo(), new string[] { ex.Message });
                }

                return succeeded;
            }

            /// <summary>
            /// Uses the same parent walk as GetWebAsync, but a 401 does not stop it, and exceptions
            /// are caught here, logged and turned into the current result, usually null.
            /// </summary>
            protected override async Task<string> GetServerRelativeUrlAsync(string pageUrl)
            {
                string result = null;

                try
                {
                    var request = new PageRequest
                    {
                        PageUrl = NormalizeUrl(pageUrl)
                    };

                    do
                    {
                        string formattedUrl = string.Format(ResourceStrings.eyc(), request.PageUrl);

                        using (HttpResponseMessage response = await Session.SendRequestAsync(formattedUrl, HttpCompletionOption.ResponseHeadersRead, System.Threading.CancellationToken.None))
                        {
                            if (response.IsSuccessStatusCode)
                            {
                                if (IsSupportedContent(response.Content))
                                {
                                    using (Stream contentStream = await response.Content.ReadAsStreamAsync())
                                    {
                                        System.Xml.XPath.XPathDocument document = new System.Xml.XPath.XPathDocument(contentStream);
                                        var navigator = document.CreateNavigator().SelectSingleNode(ResourceStrings.ejz(), DefaultNamespaces);

                                        string serverUrl;
                                        // Which node holds the address depends on whether another
                                        // node's value starts with a given prefix; the value
                                        // chosen is taken as the result.
                                        if (XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.eyl(), DefaultNamespaces), ResourceStrings.dyr()).Value.StartsWith(ResourceStrings.eyw()))
                                        {
                                            serverUrl = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.eyv(), DefaultNamespaces), ResourceStrings.eyy()).Value;
                                        }
                                        else
                                        {
                                            serverUrl = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.eyu(), DefaultNamespaces), ResourceStrings.eyx()).Value;
                                        }

                                        result = serverUrl;
                                    }
                                }
                                else if (LogHost.__n7f50ac114eff9602fa8c262e())
                                {
                                    var holder = new PageResultHolder
                                    {
                                        PageHolder = request
                                    };
                                    string body = await response.Content.ReadAsStringAsync();
                                    holder.WarningDetail = body;

                                    LogHost.Trace(new Action(holder.LogWarning));
                                }

                                // The parent step also runs after a successful read, but the loop
                                // condition ends the walk once result is non-empty.
                                if (!TryGetParentUrl(request.PageUrl, out request.PageUrl)) break;
                            }
                            else
                            {
                                LogHost.GetActiveLogWriter().WriteWarning(Guid.Empty, ResourceStrings.eyd(), ResourceStrings.ers(), new string[] { request.PageUrl, response.StatusCode.ToString() });

                                if (!TryGetParentUrl(request.PageUrl, out request.PageUrl)) break;
                            }
                        }
                    }
                    while (string.IsNullOrEmpty(result));
                }
                catch (Exception ex)
                {
                    LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.ejo(), new string[] { ex.Message });
                }

                return result;
            }

            /// <summary>
            /// Returns true only when the response's media type contains one of three
            /// resource-string values, ignoring case; null content, a missing or blank content
            /// type, or an exception gives false.
            /// </summary>
            private bool IsSupportedContent(HttpContent content)
            {
                bool supported = false;

                try
                {
                    if (content != null)
                    {
                        var closure = new LogClosure();
                        // Null-conditional access makes a missing Content-Type header give a null
                        // message instead of throwing.
                        closure.Message = content.Headers.ContentType?.MediaType;
                        LogHost.Trace(new Action(closure.WriteMessage));

                        if (!string.IsNullOrWhiteSpace(closure.Message))
                        {
                            return (closure.Message.IndexOf(ResourceStrings.fps(), StringComparison.InvariantCultureIgnoreCase) > -1 || closure.Message.IndexOf(ResourceStrings.fpt(), StringComparison.InvariantCultureIgnoreCase) > -1 || closure.Message.IndexOf(ResourceStrings.fpu(), StringComparison.InvariantCultureIgnoreCase) > -1);
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.exz(), new string[] { ex.Message });
                }

                return supported;
            }

            /// <summary>
            /// Holds the current URL as an object field, so the deferred warning in
            /// FetchWarningLogger reads the address as it was when the warning was built.
            /// </summary>
            sealed internal class UrlState
            {
                public string ResolvedUrl;
            }
            /// <summary>
            /// Pairs the URL holder with the response body so LogFetchWarning can run later through
            /// LogHost.Trace.
            /// </summary>
            sealed internal class FetchWarningLogger
            {
                public UrlState UrlHolder;
                public string ResponseBody;

                internal void LogFetchWarning() => LogHost.GetActiveLogWriter().WriteWarning(Guid.Empty, ResourceStrings.eyd(), ResourceStrings.eyi(), new string[] { UrlHolder.ResolvedUrl, ResponseBody });
            }
            /// <summary>
            /// Holds the address being tried by GetServerRelativeUrlAsync, passed by reference into
            /// TryGetParentUrl as the walk moves up.
            /// </summary>
            sealed internal class PageRequest
            {
                public string PageUrl;
            }
            /// <summary>
            /// Holds the request and the unsupported body so LogWarning can run later through
            /// LogHost.Trace.
            /// </summary>
            sealed internal class PageResultHolder
            {
                public PageRequest PageHolder;
                public string WarningDetail;

                internal void LogWarning() => LogHost.GetActiveLogWriter().WriteWarning(Guid.Empty, ResourceStrings.eyd(), ResourceStrings.ers(), new string[] { PageHolder.PageUrl, WarningDetail });
            }
        }

        /// <summary>
        /// Setting the field to null after disposing means a second Dispose call does nothing.
        /// </summary>
        public void Dispose()
        {
            if (httpClient != null)
            {
                httpClient.Dispose();
                httpClient = null;
            }
        }
    }
}
