/*
 * Connects to a SharePoint site and picks a REST or SOAP site context from the session's handler
 * type. The public properties that follow pass through to that context or to the HttpSession
 * transport. The constructors copy settings from an AuthSession, build the transport and then set
 * up headers, connection and version family. A lazily loaded list of term-set keys is built by
 * walking the taxonomy term stores. Static helpers cover URL unescaping, taking the last path
 * segment, getting a forms-authentication cookie and a process-wide throttle pause, and successful
 * responses can feed a queue of digest tokens.
 */
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Handlers;
using System.Net.Http.Headers;
using System.Threading;
using System.Threading.Tasks;
using System.Web.Services.Protocols;
using System.Xml;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core;
namespace App.Principals
{
    public partial class SharePointClient : ConnectorBase, IDisposable
    {
        /// <summary>
        /// Static field initializers run before this body, so DefaultNamespaces already exists when
        /// the prefixes are added. The first two prefixes map to the same namespace, so either one
        /// resolves to it in XPath queries.
        /// </summary>
        static SharePointClient()
        {
            DefaultNamespaces.AddNamespace(ResourceStrings.XmlPrefix1(), ResourceStrings.XmlNamespace1());
            DefaultNamespaces.AddNamespace(ResourceStrings.XmlPrefix2(), ResourceStrings.XmlNamespace1());
            DefaultNamespaces.AddNamespace(ResourceStrings.XmlPrefix3(), ResourceStrings.XmlNamespace2());
            DefaultNamespaces.AddNamespace(ResourceStrings.XmlPrefix4(), ResourceStrings.XmlNamespace3());
            DefaultNamespaces.AddNamespace(ResourceStrings.XmlPrefix5(), ResourceStrings.XmlNamespace4());
            DefaultNamespaces.AddNamespace(ResourceStrings.XmlPrefix6(), ResourceStrings.XmlNamespace5());
        }
        /// <summary>
        /// httpClient is assigned before ApplyAuthHeaders and ConfigureConnection are called, and
        /// DetectVersionFamily runs only after version is copied from the session. Only
        /// WebApiHandlerType.Rest gets DefaultSiteContext, and every other handler type gets
        /// SoapSiteContext. LoadTermSets is not called here; it runs on the first read of
        /// lazyItems.Value.
        /// </summary>
        private SharePointClient(Uri baseAddress, SPAuthenticationMode mode, AuthSession session, ProgressMessageHandler progressHandler)
        {
            BaseAddress = baseAddress;
            authMode = mode;
            config = session;
            httpClient = new HttpSession(this, baseAddress, progressHandler);
            pendingTokens = new ConcurrentQueue<CachedDigest>();
            correlationMap = new ConcurrentDictionary<Guid, string>();
            lazyItems = new Lazy<List<TermKey>>(() => LoadTermSets());
            apiHandlerType = session.ApiHandlerType;
            includeFormsAuthHeaders = session.IncludeFormsAuthHeaders;
            ApplyAuthHeaders();
            ConfigureConnection();
            version = session.Version;
            versionFamily = DetectVersionFamily();
            if (apiHandlerType == WebApiHandlerType.Rest)
                backend = new DefaultSiteContext(this);
            else
                backend = new SoapSiteContext(this);
        }
        /// <summary>
        /// The chained constructor finishes first, so this Authorization value replaces whatever
        /// the default request headers held at that point. It uses the resource scheme with the
        /// given token.
        /// </summary>
        private SharePointClient(Uri baseAddress, SPAuthenticationMode mode, AuthSession session, ProgressMessageHandler progressHandler, string token) : this(baseAddress, mode, session, progressHandler)
        {
            accessToken = token;
            httpClient.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue(ResourceStrings.AuthorizationScheme(), token);
        }
        public Uri BaseAddress { get; private set; }
        public SPAuthenticationMode AuthenticationMode
        {
            get
            {
                return authMode;
            }
        }
        public string AccessToken => accessToken;
        public HttpClientHandler ClientHandler => httpClient.clientHandler;
        internal HttpSession Transport => httpClient;
        public WebApiHandlerType ApiHandlerType2 => apiHandlerType;
        public string TimestampDocumentSetFolder { get; set; }
        public ProgressMessageHandler ProgressHandler => httpClient.progressHandler;
        public string ServerVersion => version;
        public SPVersionFamily VersionFamily => versionFamily;
        public WindowsAuthenticationType WindowsAuthType => windowsAuthType;
        /// <summary>
        /// Static, so all client instances share a single value.
        /// </summary>
        public static int ProgressPercentage { get; set; }
        /// <summary>
        /// These properties pass through to the backend chosen in the constructor, so their values
        /// depend on whether it is the REST or the SOAP context.
        /// </summary>
        public SharePointWeb Options => backend.Web;
        public SiteAdminManager Endpoint => backend.Lists;
        public string RootUrl => backend.Title;
        public string DomainName => backend.Location;
        public int TimeoutSeconds => backend.ItemCount;
        public bool IsSecure => backend.IsEnabled;
        public bool IsCached => backend.IsSameSite;
        public Guid SessionId => httpClient.ClientId;
        /// <summary>
        /// Reading this forces the backend's Lazy on first access. Later reads return the same
        /// task.
        /// </summary>
        public Task<UserDirectory> PendingContext => backend.LazyContext.Value;
        /// <summary>
        /// These are completed tasks cached once per type. DelayTask is started when the type is
        /// initialized, so awaiting it afterwards usually returns at once.
        /// </summary>
        public static readonly Task<bool> TrueTask = Task.FromResult(true);
        public static readonly Task<bool> FalseTask = Task.FromResult(false);
        public static readonly Task DelayTask = Task.Delay(1);
        /// <summary>
        /// LoadTermSets passes both constants to ExecuteQueryWithRetry on every query.
        /// ResetThrottle sleeps 80000 milliseconds, which matches these 80 seconds, but it does not
        /// read the constant.
        /// </summary>
        public const int ThrottleWaitSeconds = 80;
        public const int RetryCount = 4;
        /// <summary>
        /// Static and shared by every instance. ResetThrottle waits only while this is nonzero.
        /// </summary>
        private static int throttleFlag = 0;
        private static SharePointClient sharedInstance = null;
        private static Dictionary<string, string> settingsCache = new Dictionary<string, string>();
        /// <summary>
        /// A plain static get and set with no locking, so it holds whichever client was assigned
        /// last.
        /// </summary>
        public static SharePointClient Instance
        {
            get
            {
                return sharedInstance;
            }
            set
            {
                sharedInstance = value;
            }
        }
        private HttpSession httpClient = null;
        private readonly Backend backend = null;
        private readonly WebApiHandlerType apiHandlerType = WebApiHandlerType.Rest;
        private readonly AuthSession config = null;
        private readonly SPAuthenticationMode authMode = SPAuthenticationMode.None;
        private readonly string accessToken = null;
        private string version = string.Empty;
        private SPVersionFamily versionFamily = SPVersionFamily.SharePointOnline;
        private WindowsAuthenticationType windowsAuthType = WindowsAuthenticationType.Unknown;
        private bool includeFormsAuthHeaders = false;
        private string pendingFormsToken = null;
        /// <summary>
        /// Walks term stores, then groups, then term sets, and issues one ExecuteQueryWithRetry per
        /// level for each parent. A failure while loading one store's groups or one group's term
        /// sets is logged, and the walk moves on to the next item. If creating the context or
        /// loading the stores fails, the method returns null instead of an empty list. Lazy then
        /// caches that null, so later reads of lazyItems.Value do not retry.
        /// </summary>
        private List<TermKey> LoadTermSets()
        {
            try
            {
                using (var ctx = CreateClientContext())
                {
                    TaxonomySession taxonomySession = TaxonomySession.GetTaxonomySession(ctx);
                    TermStoreCollection termStores = taxonomySession.TermStores;
                    ctx.Load(termStores);
                    ClientContextExtensions.ExecuteQueryWithRetry(ctx, RetryCount, ThrottleWaitSeconds);
                    var termList = new List<TermKey>();
                    foreach (TermStore termStore in termStores)
                    {
                        // The log contexts keep the current store, group and term set so that the
                        // Action delegates passed to WriteVerbose can log their names. Each inner
                        // context links back to its parent.
                        StoreLogContext storeContext = new StoreLogContext();
                        storeContext.Store = termStore;
                        try
                        {
                            LogHost.WriteVerbose(new Action(storeContext.LogStoreName));

                            TermGroupCollection groups = storeContext.Store.Groups;
                            ctx.Load(groups);
                            ClientContextExtensions.ExecuteQueryWithRetry(ctx, RetryCount, ThrottleWaitSeconds);

                            foreach (TermGroup termGroup in groups)
                            {
                                GroupLogContext groupContext = new GroupLogContext();
                                groupContext.StoreContext = storeContext;
                                groupContext.Group = termGroup;
                                try
                                {
                                    LogHost.WriteVerbose(new Action(groupContext.LogGroupName));

                                    TermSetCollection termSets = groupContext.Group.TermSets;
                                    ctx.Load(termSets);
                                    ClientContextExtensions.ExecuteQueryWithRetry(ctx, RetryCount, ThrottleWaitSeconds);

                                    foreach (TermSet termSet in termSets)
                                    {
                                        TermSetLogContext termSetContext = new TermSetLogContext();
                                        termSetContext.GroupContext = groupContext;
                                        termSetContext.TermSet = termSet;
                                        try
                                        {
                                            LogHost.WriteVerbose(new Action(termSetContext.LogTermSetName));
                                            // Each key pairs the term set's Id with the Id of the
                                            // store it came from.
                                            termList.Add(new TermKey(termSet.Id, termStore.Id));
                                        }
                                        catch (Exception ex)
                                        {
                                            // The logged arguments get shorter at each outer
                                            // catch: term-set failures name the group, store and
                                            // term set, group failures name the group and store,
                                            // and store failures name the store only.
                                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.TermSetLoadError(), new string[] { termGroup.Name, termStore.Name, termSet.Name, ex.Message });
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.TermSetLoadError(), new string[] { termGroup.Name, termStore.Name, ex.Message });
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.TermSetLoadError(), new string[] { termStore.Name, ex.Message });
                        }
                    }
                    return termList;
                }
            }
            catch (Exception ex)
            {
                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.TermSetLoadError(), new string[] { ex.Message });
            }
            return null;
        }
        /// <summary>
        /// Each read creates and initializes a new loader, so two reads run Initialize twice and
        /// return different objects. Assigning to this property has no effect.
        /// </summary>
        public SearchSchemaLoader Requests
        {
            get
            {
                SearchSchemaLoader loader = new SearchSchemaLoader(this);
                loader.Initialize();
                return loader;
            }
            set
            { }
        }
        /// <summary>
        /// A thread-safe FIFO filled by ReadTokenHeader, so concurrent responses can enqueue
        /// without locking.
        /// </summary>
        private readonly ConcurrentQueue<CachedDigest> pendingTokens;
        public Task<HttpResponseMessage> SendPost(string url, HttpContent content) => httpClient.PostAsync(url, content);
        public Task<HttpResponseMessage> SendGet(string url) => httpClient.GetAsync(url);
        /// <summary>
        /// Enqueues at most one digest per call, taken from the first value of the token header.
        /// Null responses, non-success statuses, a missing header and blank values add nothing.
        /// Exceptions are logged and not rethrown.
        /// </summary>
        public void ReadTokenHeader(HttpResponseMessage httpResponse)
        {
            try
            {
                if ((httpResponse != null) && httpResponse.IsSuccessStatusCode)
                {
                    IEnumerable<string> headerValues = null;
                    var header = httpResponse.Headers;
                    if (header.TryGetValues(ResourceStrings.TokenHeaderName(), out headerValues))
                    {
                        var cookie = headerValues.FirstOrDefault();
                        if (!string.IsNullOrWhiteSpace(cookie))
                            pendingTokens.Enqueue(new CachedDigest(cookie));
                    }
                }
            }
            catch (Exception ex)
            {
                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.TokenHeaderReadError(), new string[] { ex.Message });
            }
        }
        private readonly ConcurrentDictionary<Guid, String> correlationMap;
        public static XmlNamespaceManager DefaultNamespaces { get; private set; } = new XmlNamespaceManager(new NameTable());
        private readonly Lazy<List<TermKey>> lazyItems;
        public static SearchRequestQueue GlobalRefresher { get; private set; } = new SearchRequestQueue();
        /// <summary>
        /// For example, "a%20b" returns "a b". If unescaping throws, as it does for a null value,
        /// the error is logged and an empty string is returned, never null.
        /// </summary>
        public static string UnescapeUrl(string value)
        {
            String DataString = string.Empty;
            try
            {
                DataString = Uri.UnescapeDataString(value);
            }
            catch (Exception ex)
            {
                LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.UnescapeError(), new string[] { value, ex.Message });
            }
            return DataString;
        }
        /// <summary>
        /// Returns the text after the last occurrence of the resource separator, or the whole path
        /// when the separator is absent. A path ending in the separator gives an empty string. A
        /// null path throws inside the try, is logged, and returns null.
        /// </summary>
        public static string GetLastSegment(string path)
        {
            try
            {
                int index = path.LastIndexOf(ResourceStrings.PathSeparator());
                if (index > -1)
                    return path.Substring(index + 1);
                else
                    return path;
            }
            catch (Exception ex)
            {
                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.LastSegmentError(), new string[] { ex.Message });
            }
            return path;
        }
        /// <summary>
        /// Only Forms mode with a NetworkCredential calls the authentication service, and any other
        /// combination returns null. A null result also comes back when login reports an error
        /// code, when the named cookie is not in the container for rootSiteUri, or when an
        /// exception is logged. The service proxy is disposed in the finally block on every path.
        /// </summary>
        public static Cookie GetAuthCookie(string rootSiteUri, SPAuthenticationMode mode, ICredentials credentials)
        {
            if ((mode == SPAuthenticationMode.Forms) && (credentials is NetworkCredential))
            {
                Cookie cookieObject1 = null;
                Pelvera.SharePoint.Core.AuthenticationManagement.Authentication authentication1 = null;
                CookieCollection cookies = null;
                // ServicePointManager settings are process-wide, so enabling Expect100Continue and
                // these TLS versions affects every later connection in the process, not only this
                // login.
                ServicePointManager.Expect100Continue = true;
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
                try
                {
                    authentication1 = new Pelvera.SharePoint.Core.AuthenticationManagement.Authentication();
                    // The service URL is built by formatting rootSiteUri into the resource format.
                    // The fresh CookieContainer is where Login leaves the session cookie that is
                    // read below.
                    authentication1.Url = string.Format(ResourceStrings.AuthenticationServiceUrlFormat(), rootSiteUri);
                    authentication1.Credentials = credentials;
                    authentication1.CookieContainer = new CookieContainer();
                    Pelvera.SharePoint.Core.AuthenticationManagement.AuthenticationMode authenticationMode = authentication1.Mode();
                    var loginResultObject = authentication1.Login(((NetworkCredential)credentials).UserName, ((NetworkCredential)credentials).Password);
                    if (loginResultObject.ErrorCode == Pelvera.SharePoint.Core.AuthenticationManagement.LoginErrorCode.NoError)
                    {
                        CookieContainer authCookies = authentication1.CookieContainer;
                        cookies = authCookies.GetCookies(new Uri(rootSiteUri));
                        cookieObject1 = cookies[loginResultObject.CookieName];
                    }
                    return cookieObject1;
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.LogCategory(), ResourceStrings.AuthCookieError(), new string[] { rootSiteUri, mode.ToString(), ((NetworkCredential)credentials).UserName, ex.Message });
                }
                finally
                {
                    if (authentication1 != null)
                    {
                        authentication1.Dispose();
                        authentication1 = null;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Assigns the transport handler's own CookieContainer instance, so the SOAP protocol and
        /// the HTTP transport share a single cookie store from then on.
        /// </summary>
        public void SetCookies(SoapHttpClientProtocol protocol) => protocol.CookieContainer = httpClient.clientHandler.CookieContainer;
        /// <summary>
        /// Blocks the calling thread for 80 seconds when the flag is set, then clears it. The check
        /// and the exchange are separate steps, so each thread that sees a nonzero flag before it
        /// is cleared sleeps on its own.
        /// </summary>
        public static void ResetThrottle()
        {
            if (throttleFlag != 0)
            {
                Thread.Sleep(80000);
                Interlocked.Exchange(ref throttleFlag, 0);
            }
        }
    }
}
