/*
 * Wraps an HttpClient around a SharePoint site so callers can fetch XML documents, form digests
 * and SOAP responses with one shared set of credentials or cookies. A context comes from one of
 * the two CreateContextAsync overloads. They probe the URL anonymously for SiteInformation headers
 * and walk up the path until the web API answers. They then build a ProgressMessageHandler over an
 * HttpClientHandler, set default headers and the version family, and run MountAsync to load the
 * web, site and current user before storing the context as CurrentContext. Cookie sign-in goes
 * through GetCookiesAsync, which uses the nested ClaimsLoginDialog and reads browser cookies
 * through WinINet in ClaimsCookieReader. GetDocumentAsync and GetAsyncWithRetry retry with
 * doubling delays and raise a static throttling flag that WaitIfThrottled clears, and several
 * statics (CurrentContext, Host, SiteInfo, DefaultNamespaces, the cookie header map) are shared by
 * all instances and overwritten by the newest context.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Xml;
using System.Web;
using System.Xml.XPath;
using System.Threading;
using System.Text;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Collections.Concurrent;
using System.Linq;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Net.Http.Handlers;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using System.Collections;
using System.Reflection;
using System.Net.Http.Headers;
using System.Web.Services.Protocols;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core.Extensions;
using Pelvera.SharePoint.Core.AuthenticationManagement;
using Pelvera.Windows.Logging;

namespace Pelvera.SharePoint.Core
{
    public partial class SPClaimsContext : HttpClient, ISoapWebRequestConfigurator
    {
        /// <summary>
        /// Process-wide throttling flag: 0 means clear, 1 is written by GetDocumentAsync or
        /// GetAsyncWithRetry on a 429 or 503 response, and WaitIfThrottled resets it to 0 after
        /// pausing.
        /// </summary>
        static int _isThrottled = 0;
        public static int ProgressPercentage { get; set; } = 0;
        /// <summary>
        /// Null when the parameterless constructor is used, so SetCookies, CreateClientContext and
        /// Configure need a context built by one of the other constructors.
        /// </summary>
        private readonly HttpClientHandler _handler = null;
        /// <summary>
        /// Set only by the three-argument constructor; its InnerHandler is the HttpClientHandler
        /// that actually carries credentials and cookies.
        /// </summary>
        private readonly ProgressMessageHandler _progressMessagehandler = null;
        public HttpClientHandler Handler => _handler;
        public string TimestampDocumentSetFolder { get; set; } = null;
        public ProgressMessageHandler ProgressHandler => _progressMessagehandler;
        public string FullVersion => _fullVersion;
        public SPVersionFamily Version => _versionFamily;
        public WindowsAuthenticationType AuthenticationType => _authenticationType;
        public bool IsOnline => _isOnline;
        /// <summary>
        /// Assigned at the end of each CreateContextAsync, after MountAsync, so the newest context
        /// replaces any earlier one; DownloadDocumentAsync sends through this static rather than
        /// through the instance it is called on.
        /// </summary>
        static SPClaimsContext _currentContext = null;
        public static SPClaimsContext CurrentContext { get { return SPClaimsContext._currentContext; } set { SPClaimsContext._currentContext = value; } }
        private string _fullVersion = string.Empty;
        private SPVersionFamily _versionFamily = SPVersionFamily.SharePointOnline;
        private WindowsAuthenticationType _authenticationType = WindowsAuthenticationType.Unknown;
        private bool _isOnline = false;
        /// <summary>
        /// Static, so it holds the host of whichever context ran MountAsync most recently.
        /// </summary>
        public static string Host { get; set; }
        private SPWebCache _webCache;
        private SPSiteCache _siteCache;
        public SPWebCache Web => _webCache;
        public SPSiteCache Site => _siteCache;
        public string LoginName { get; private set; }
        public string EmailID { get; private set; }
        public int UserID { get; private set; }
        public bool IsSiteAdmin { get; private set; }
        /// <summary>
        /// Copied from SiteInformation.IncludeFormsAuthHeaders in CreateContextAsync and used to
        /// choose between the two SR.X_FORMS_BASED_AUTH_ACCEPTED header values for this HttpClient,
        /// for SOAP proxies and for plain WebRequests.
        /// </summary>
        private bool _includeFormsAuthAcceptedHeader = false;
        /// <summary>
        /// Retry budget shared by GetDocumentAsync and GetAsyncWithRetry; delay is the first
        /// back-off in milliseconds and doubles after each failed attempt, so four throttled
        /// attempts wait 80000, 160000, 320000 and 640000 ms.
        /// </summary>
        private int retryCount = 4;
        private int delay = 80000;
        /// <summary>
        /// Set only by the cookie-container CreateContextAsync, from the header that
        /// GetCookiesAsync stored under the same URL string.
        /// </summary>
        private string _cookieHeader = null;
        /// <summary>
        /// Hands over the handler's CookieContainer object itself, so cookies added through the
        /// SOAP proxy or through this HttpClient are visible to both.
        /// </summary>
        public void SetCookies(SoapHttpClientProtocol protocol)
        {
            protocol.CookieContainer = _handler.CookieContainer;
        }
        /// <summary>
        /// Sleeps a fixed 80000 ms whatever back-off the retry loops had reached, then clears the
        /// flag; every thread that reads the flag before it is cleared sleeps the full time.
        /// </summary>
        public static void WaitIfThrottled()
        {
            if (_isThrottled != 0)
            {
                Thread.Sleep(80000);
                Interlocked.Exchange(ref _isThrottled, 0);
            }
        }
        /// <summary>
        /// Uses HttpClient's default handler and leaves _handler, BaseAddress and the form digest
        /// queue unset; only the shared namespaces are prepared.
        /// </summary>
        public SPClaimsContext() : base()
        {
            IntializeNamespaces();
        }
        /// <summary>
        /// Replaces the static DefaultNamespaces with a fresh manager on each call. Every XPath
        /// query here and in ContextInformation resolves its prefixes through it, so it must run
        /// before any document is parsed, which is why both constructors and both
        /// CreateContextAsync overloads call it first.
        /// </summary>
        public static void IntializeNamespaces()
        {
            DefaultNamespaces = new XmlNamespaceManager(new NameTable());
            DefaultNamespaces.AddNamespace(XMLNamespaces.Atom.Prefix, XMLNamespaces.Atom.Uri);
            DefaultNamespaces.AddNamespace(XMLNamespaces.AtomScheme.Prefix, XMLNamespaces.Atom.Uri);
            DefaultNamespaces.AddNamespace(XMLNamespaces.ODataMetadata.Prefix, XMLNamespaces.ODataMetadata.Uri);
            DefaultNamespaces.AddNamespace(XMLNamespaces.ODataData.Prefix, XMLNamespaces.ODataData.Uri);
            DefaultNamespaces.AddNamespace(XMLNamespaces.ODataData12.Prefix, XMLNamespaces.ODataData12.Uri);
            DefaultNamespaces.AddNamespace(XMLNamespaces.ODataData11.Prefix, XMLNamespaces.ODataData11.Uri);
        }
        /// <summary>
        /// Two-hour timeout; _progressMessagehandler stays null here, so ProgressHandler returns
        /// null for contexts built this way.
        /// </summary>
        public SPClaimsContext(Uri siteUri, HttpClientHandler handler) : base(handler)
        {
            this.BaseAddress = siteUri;
            _handler = handler;
            Timeout = TimeSpan.FromHours(2);
            IntializeNamespaces();
            _allFormDigestCache = new ConcurrentQueue<FormDigestCache>();
        }
        /// <summary>
        /// The handler chain must be ProgressMessageHandler over HttpClientHandler; the cast throws
        /// InvalidCastException for any other InnerHandler. The static SiteInfo is overwritten by
        /// every context built through this constructor.
        /// </summary>
        public SPClaimsContext(Uri siteUri, ProgressMessageHandler progressMessagehandler, SiteInformation info) : base(progressMessagehandler)
        {
            this.BaseAddress = siteUri;
            _progressMessagehandler = progressMessagehandler;
            _handler = (HttpClientHandler)_progressMessagehandler.InnerHandler;
            // Thirty minutes here, against two hours in the handler-only constructor.
            Timeout = TimeSpan.FromMinutes(30);
            IntializeNamespaces();
            _allFormDigestCache = new ConcurrentQueue<FormDigestCache>();
            SiteInfo = info;
        }
        public static SiteInformation SiteInfo { get; private set; }
        /// <summary>
        /// Maps the URL string passed to GetCookiesAsync to the cookie header the login dialog
        /// produced. The key is the caller's raw URL, not the unescaped one, so the cookie
        /// CreateContextAsync overload must receive the identical string to find it.
        /// </summary>
        static readonly Dictionary<string, string> _allCookieHeaders = new Dictionary<string, string>();
        public static XmlNamespaceManager DefaultNamespaces { get; private set; }
        /// <summary>
        /// Returns an empty string instead of throwing when unescaping fails, for example on a null
        /// url, and logs the failure.
        /// </summary>
        public static string UnescapeDataString(string url)
        {
            string s = string.Empty;
            try
            {
                s = Uri.UnescapeDataString(url);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetCookiesAsyncForUrl, new string[] { url, ex.Message });
            }
            return s;
        }
        /// <summary>
        /// Only forms mode with a NetworkCredential holding a user name passes the first check;
        /// every other combination returns null. The Authentication proxy logs in with the plain
        /// user name and password, and on NoError the cookie named by loginResult.CookieName is
        /// taken from those stored for siteUrl. Any exception, including a bad siteUrl, is
        /// swallowed and also yields null, and the proxy is disposed on every path.
        /// </summary>
        public static Cookie GetCookie(string siteUrl, SPAuthenticationMode authenticationMode, ICredentials credential)
        {
            NetworkCredential nc = credential as NetworkCredential;
            if (authenticationMode == SPAuthenticationMode.Forms && nc != null && !string.IsNullOrEmpty(nc.UserName))
            {
                Cookie authCookie = null;
                Authentication authenticationService = null;
                CookieCollection authCookies = null;
                try
                {
                    authenticationService = new Authentication();
                    authenticationService.Url = string.Format(SR.SPContext_GetCookie_AuthSvcUrl, siteUrl);
                    authenticationService.Credentials = credential;
                    authenticationService.CookieContainer = new CookieContainer();
                    AuthenticationMode authMode = authenticationService.Mode();
                    LoginResult loginResult = authenticationService.Login(nc.UserName, nc.Password);
                    if (loginResult.ErrorCode == LoginErrorCode.NoError)
                    {
                        CookieContainer container = authenticationService.CookieContainer;
                        authCookies = container.GetCookies(new Uri(siteUrl));
                        // The CookieCollection indexer gives null when no cookie has that name, so
                        // a login without the expected cookie also returns null.
                        authCookie = authCookies[loginResult.CookieName];
                    }
                }
                catch (Exception)
                {
                }
                finally
                {
                    if (authenticationService != null)
                    {
                        authenticationService.Dispose();
                        authenticationService = null;
                    }
                }
                return authCookie;
            }
            return null;
        }
        /// <summary>
        /// Acts on the context argument rather than on this. HttpRequestHeaders.Add appends, so a
        /// second call on one context sends both values; CreateContextAsync calls it once, right
        /// after copying the flag.
        /// </summary>
        public void AssociateRequestHeadersWithConfiguration(SPClaimsContext context)
        {
            if (context._includeFormsAuthAcceptedHeader)
            {
                context.DefaultRequestHeaders.Add(SR.X_FORMS_BASED_AUTH_ACCEPTED, SR.X_FORMS_BASED_AUTH_ACCEPTED_HEADER_VALUE);
            }
            else
            {
                context.DefaultRequestHeaders.Add(SR.X_FORMS_BASED_AUTH_ACCEPTED, SR.X_FORMS_BASED_AUTH_ACCEPTED_HEADER_DEFAULT_VALUE);
            }
        }
        /// <summary>
        /// Keeps connections alive by clearing ConnectionClose and adding the SR.CONNECTION header;
        /// like the method above, it changes the context passed in.
        /// </summary>
        public void AssociateDefaultRequestHeadersForConnection(SPClaimsContext context)
        {
            context.DefaultRequestHeaders.ConnectionClose = false;
            context.DefaultRequestHeaders.Add(SR.CONNECTION, SR.CONNECTION_HEADER_VALUE);
        }
        public static string GetLeftPart(string url)
        {
            Uri uri = null;
            string leftPart = string.Empty;
            try
            {
                uri = new Uri(url);
                leftPart = uri.GetLeftPart(UriPartial.Authority);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetLeftPart_AtionNamePref, new string[] { url, ex.Message });
                leftPart = url;
            }
            return leftPart;
        }
        /// <summary>
        /// Sends a GET with a fresh HttpClient that has no credentials, so the response headers
        /// describe how the site challenges or answers. A 403, 401 or 200 builds a SiteInformation
        /// from those headers, with the 403 case explicitly marked as not needing the forms header.
        /// Any other status, or any exception, gives null.
        /// </summary>
        public async static Task<SiteInformation> GetSiteInformationAsync(string url)
        {
            try
            {
                using (HttpClient client = new HttpClient())
                {
                    System.Net.Http.Headers.HttpRequestHeaders headers = client.DefaultRequestHeaders;
                    headers.Add(SR.SOAPAction, SR.ACCEPT_HEADER_VALUE);
                    using (HttpResponseMessage response = await client.GetAsync(url))
                    {
                        if (response.StatusCode == HttpStatusCode.Forbidden)
                        {
                            SiteInformation siteInfo = new SiteInformation(response.Headers) { IncludeFormsAuthHeaders = false };
                            return siteInfo;
                        }
                        else if (response.StatusCode == HttpStatusCode.Unauthorized || response.StatusCode == HttpStatusCode.OK)
                        {
                            SiteInformation siteInfo = new SiteInformation(response.Headers);
                            return siteInfo;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetSiteInfoAsync, new string[] { url, ex.Message });
            }
            return null;
        }
        /// <summary>
        /// Cuts the URL at the first case-insensitive SR._layoutsoverridesssp match and removes
        /// trailing '/' characters, so the REST path can be appended cleanly.
        /// </summary>
        static string TrimUrl(string url)
        {
            int i = url.IndexOf(SR._layoutsoverridesssp, StringComparison.InvariantCultureIgnoreCase);
            if (i > -1) url = url.Substring(0, i);
            return url.TrimEnd('/');
        }
        /// <summary>
        /// Drops the last SR.forwardslash-separated segment. An index of 7 or less counts as the
        /// start of the URL, so false with an empty parentUrl ends any upward walk.
        /// </summary>
        static bool TryGetParentUrl(string url, out string parentUrl)
        {
            int forwardSlashIndex = url.LastIndexOf(SR.forwardslash);
            if (forwardSlashIndex > 7)
            {
                parentUrl = url.Substring(0, forwardSlashIndex);
                return true;
            }
            else
            {
                parentUrl = string.Empty;
                return false;
            }
        }
        /// <summary>
        /// Probes SR._apiweb at the URL and, when the request fails, has the wrong content type or
        /// yields no ServerRelativeUrl, tries again one segment higher. The result is the last
        /// SPWebCache built, which can carry an empty ServerRelativeUrl, or null if no probe
        /// succeeded before the walk reached the top.
        /// </summary>
        public async Task<SPWebCache> GetWebAsync(string url)
        {
            SPWebCache webCache = null;
            string serverRelativeUrl = null;
            string siteUrl = TrimUrl(url);

            do
            {
                string requestUri = string.Format(SR._apiweb, siteUrl);
                using (HttpResponseMessage response = await GetAsync(requestUri))
                {
                    if (response.IsSuccessStatusCode && HasValidContentType(response.Content))
                    {
                        using (Stream stream = await response.Content.ReadAsStreamAsync())
                        {
                            // The cache is tied to the URL currently probed, which may already be
                            // a parent of the input.
                            webCache = new SPWebCache(this, new Uri(siteUrl), new System.Xml.XPath.XPathDocument(stream));
                            serverRelativeUrl = webCache.ServerRelativeUrl;
                        }
                    }
                    if (string.IsNullOrEmpty(serverRelativeUrl))
                    {
                        if (!TryGetParentUrl(siteUrl, out siteUrl))
                        {
                            break;
                        }
                    }
                }
            } while (string.IsNullOrEmpty(serverRelativeUrl));
            return webCache;
        }
        /// <summary>
        /// Static counterpart of GetWebAsync used before any context exists; it builds its own
        /// HttpClient over the given handler, with the forms header chosen by isHeaderRequired and
        /// keep-alive headers. Unlike GetWebAsync, the first response that passes the status and
        /// content-type checks ends the loop whatever value is extracted.
        /// </summary>
        private async static Task<string> GetServerRelativeUrlAsync(string url, HttpClientHandler handler, bool isHeaderRequired)
        {
            string serverRelativeUrl = string.Empty;
            var client = new HttpClient(handler);
            if (isHeaderRequired)
            {
                client.DefaultRequestHeaders.Add(SR.X_FORMS_BASED_AUTH_ACCEPTED, SR.X_FORMS_BASED_AUTH_ACCEPTED_HEADER_VALUE);
            }
            else
            {
                client.DefaultRequestHeaders.Add(SR.X_FORMS_BASED_AUTH_ACCEPTED, SR.X_FORMS_BASED_AUTH_ACCEPTED_HEADER_DEFAULT_VALUE);
            }
            client.DefaultRequestHeaders.ConnectionClose = false;
            client.DefaultRequestHeaders.Add(SR.CONNECTION, SR.CONNECTION_HEADER_VALUE);
            do
            {
                string requestUri = string.Format(SR._apiweb, url);
                using (HttpResponseMessage response = await client.GetAsync(requestUri))
                {
                    if (response.IsSuccessStatusCode && HasValidContentType(response.Content))
                    {
                        using (Stream stream = await response.Content.ReadAsStreamAsync())
                        {
                            XPathDocument document = new XPathDocument(stream);
                            XPathNavigator navigator = document.CreateNavigator();
                            serverRelativeUrl = navigator.SelectSingleNode(XPaths.Web_ServerRelativeUrl, DefaultNamespaces).GetNodeValueOrEmpty();
                            break;
                        }
                    }
                    // Same upward walk as TryGetParentUrl, written inline; at an index of 7 or
                    // less the loop stops and whatever was found, possibly empty, is returned, so
                    // CreateContextAsync keeps its trimmed URL.
                    int forwardSlashIndex = url.LastIndexOf(SR.forwardslash);
                    if (forwardSlashIndex > 7)
                        url = url.Substring(0, forwardSlashIndex);
                    else
                    {
                        break;
                    }
                }
            } while (string.IsNullOrEmpty(serverRelativeUrl));
            return serverRelativeUrl;
        }
        private readonly ConcurrentQueue<FormDigestCache> _allFormDigestCache;
        /// <summary>
        /// Drains the queue front to back. Expired entries are discarded, and the first unexpired
        /// one is removed and returned, so a queued digest is handed out once. With none left it
        /// posts to the context-info endpoint; a blank digest, a null result or an exception all
        /// produce an empty string.
        /// </summary>
        public async Task<string> GetFormDigestAsync()
        {
            FormDigestCache formDigestCache = null;
            try
            {
                while (_allFormDigestCache.TryDequeue(out formDigestCache))
                {
                    if (!formDigestCache.IsExpired)
                        return formDigestCache.FormDigestValue;
                }
                var contextInformation = await GetContextInformationAsync().ConfigureAwait(false);
                if (contextInformation != null && !string.IsNullOrWhiteSpace(contextInformation.FormDigestValue))
                    return contextInformation.FormDigestValue;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.SPContext_FormDigest_RootNodeName, SR.SPContext_FormDigest_WebSvcOpName, new string[] { ex.Message });
            }
            return string.Empty;
        }
        /// <summary>
        /// Needs a mounted context because the endpoint is built from Web.ServerRelativeUrl; before
        /// MountAsync, Web is null and the resulting exception is logged and gives null. The POST
        /// has an empty body, and a non-success status is logged with its reason phrase and also
        /// gives null.
        /// </summary>
        public async Task<ContextInformation> GetContextInformationAsync()
        {
            try
            {
                var requestUri = string.Format(SR._webcontextinfo, Web.ServerRelativeUrl.TrimEnd('/'));
                using (var response = await PostAsync(requestUri, new StringContent(string.Empty)))
                {
                    if (response.IsSuccessStatusCode)
                    {
                        using (Stream stream = await response.Content.ReadAsStreamAsync())
                        {
                            return new ContextInformation(new XPathDocument(stream));
                        }
                    }
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetContextProvider, new string[] { SR.Errors_Content_PostError, response.ReasonPhrase });
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetContextProvider, new string[] { ex.Message });
            }
            return null;
        }
        /// <summary>
        /// The ClientContext shares this context's credential object and, through an
        /// ExecutingWebRequest handler, the same CookieContainer, so sign-in cookies reach every
        /// request it executes. Web must already be mounted for its Url.
        /// </summary>
        public ClientContext CreateClientContext()
        {
            ClientContext ctx = new ClientContext(this.Web.Url);
            ctx.Credentials = _handler.Credentials;
            if (_handler.CookieContainer != null)
                ctx.ExecutingWebRequest += (sender, e) => e.WebRequestExecutor.WebRequest.CookieContainer = _handler.CookieContainer;
            return ctx;
        }
        /// <summary>
        /// Same wiring as the parameterless overload, aimed at any url instead of the mounted web.
        /// </summary>
        public ClientContext CreateClientContext(string url)
        {
            ClientContext ctx = new ClientContext(url);
            ctx.Credentials = _handler.Credentials;
            if (_handler.CookieContainer != null)
                ctx.ExecutingWebRequest += (sender, e) => e.WebRequestExecutor.WebRequest.CookieContainer = _handler.CookieContainer;
            return ctx;
        }
        /// <summary>
        /// True only when the Content-Type media type contains SR.contenttype, compared
        /// case-insensitively. Null content gives false, and a response without a Content-Type
        /// header throws inside the try, is logged and also gives false.
        /// </summary>
        private static bool HasValidContentType(HttpContent content)
        {
            bool result = false;
            try
            {
                if (content != null)
                {
                    MediaTypeHeaderValue media = content.Headers.ContentType;
                    return media.MediaType.IndexOf(SR.contenttype, StringComparison.InvariantCultureIgnoreCase) > -1;
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_HasChkMediaType_SPClaimsContext, new string[] { ex.Message });
            }
            return result;
        }
        /// <summary>
        /// Order matters here. The web cache mounts first, and its ServerRelativeUrl builds the
        /// current-user query that follows the site cache. Any failure is logged and swallowed, so
        /// the return gives no sign of whether UserID, IsSiteAdmin, LoginName and EmailID were
        /// filled. A null user document throws at CreateNavigator and leaves them at their
        /// defaults.
        /// </summary>
        public async Task MountAsync()
        {
            try
            {
                _webCache = new SPWebCache(this, this.BaseAddress);
                Host = BaseAddress.Host;
                await _webCache.MountAsync();
                // The web can resolve to a URL other than BaseAddress; the difference is only
                // traced, and BaseAddress stays as it was.
                if (this.BaseAddress != new Uri(this._webCache.Url))
                {
                    LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.SPContext_Mount_RootNode, new string[] { SR.SPContext_Mount_Error, this.BaseAddress.ToString(), _webCache.Url }));
                }
                _siteCache = new SPSiteCache(this);
                await _siteCache.MountAsync().ConfigureAwait(false);
                var userDocument = await this.GetDocumentAsyncWithRetry(string.Format(SR._apiwebcurrentuser, Web.ServerRelativeUrl.TrimEnd('/')));
                // The four user fields below are selected relative to this profile node, each
                // passed through EnsureAvailability with its own SR label.
                XPathNavigator userPropertiesNavigator = userDocument.CreateNavigator().SelectSingleNode(SR.entry_content_m__profile, DefaultNamespaces);
                this.UserID = userPropertiesNavigator.SelectSingleNode(SR.m__properties_d__ID, DefaultNamespaces).EnsureAvailability(SR.SPContext_Mount_UserID).ValueAsInt;
                this.IsSiteAdmin = userPropertiesNavigator.SelectSingleNode(SR.m__properties_d_IsSiteAdmin, DefaultNamespaces).EnsureAvailability(SR.SPContext_Mount_IsSiteAdmin).ValueAsBoolean;
                this.LoginName = userPropertiesNavigator.SelectSingleNode(SR.m__properties_d_LoginName, DefaultNamespaces).EnsureAvailability(SR.SPContext_Mount_LoginName).Value;
                this.EmailID = userPropertiesNavigator.SelectSingleNode(SR.m__properties_d_Email, DefaultNamespaces).EnsureAvailability(SR.SPContext_Mount_Email).Value;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.SPContext_Mount_RootNode, new string[] { ex.Message });
            }
        }
        /// <summary>
        /// Makes up to retryCount GETs; a success is parsed into an XPathDocument and a 404 returns
        /// null at once. A 429 or 503 sets the throttle flag and waits on the token's handle for
        /// the current back-off; other failures retry immediately, though the back-off still
        /// doubles. When all four attempts are throttled, the waits total
        /// 80000+160000+320000+640000 ms before null comes back, and an exception ends the method
        /// with null after logging.
        /// </summary>
        public async Task<XPathDocument> GetDocumentAsync(string relativeUrl, CancellationToken token)
        {
            int retryAttempts = 0;
            int backoffInterval = delay;
            while (retryAttempts < retryCount)
            {
                try
                {
                    using (HttpResponseMessage response = await GetAsync(relativeUrl))
                    {
                        if (response.IsSuccessStatusCode)
                        {
                            using (Stream stream = await response.Content.ReadAsStreamAsync())
                            {
                                return new XPathDocument(stream);
                            }
                        }
                        else
                        {
                            LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.SPClaimsContext_GetDocumentAsyncOpName, new string[] { response.StatusCode.ToString(), response.ReasonPhrase, response.RequestMessage.RequestUri.ToString() });
                            if (response != null && (response.StatusCode == (HttpStatusCode)429 || response.StatusCode == HttpStatusCode.ServiceUnavailable))
                            {
                                Interlocked.Exchange(ref _isThrottled, 1);
                                // WaitOne returns true only when the token is cancelled during the
                                // wait, which stops retrying and falls through to the final null.
                                bool cancelled = token.WaitHandle.WaitOne(backoffInterval);
                                if (cancelled)
                                {
                                    break;
                                }
                                retryAttempts++;
                                backoffInterval = backoffInterval * 2;
                            }
                            else if (response != null && response.StatusCode == HttpStatusCode.NotFound)
                            {
                                return null;
                            }
                            else
                            {
                                retryAttempts++;
                                backoffInterval = backoffInterval * 2;
                            }
                        }
                    }
                }
                catch (WebException wex)
                {
                    HttpWebResponse response = wex.Response as HttpWebResponse;
                    if (response != null && (response.StatusCode == (HttpStatusCode)429 || response.StatusCode == HttpStatusCode.ServiceUnavailable))
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.SPClaimsContext_GetDocumentAsyncOpName, new string[] { response.StatusCode.ToString(), wex.Message, wex.StackTrace });
                        Thread.Sleep(backoffInterval);
                        retryAttempts++;
                        backoffInterval = backoffInterval * 2;
                    }
                    else
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.SPClaimsContext_GetDocumentAsyncOpName, new string[] { relativeUrl, wex.Message, wex.StackTrace });
                    }
                    return null;
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.SPClaimsContext_GetDocumentAsyncOpName, new string[] { relativeUrl, ex.Message, ex.StackTrace });
                    return null;
                }
            }
            return null;
        }
        /// <summary>
        /// Unescapes the URL and reads its SiteInformation. It then gets cookies either from the
        /// interactive login window or, when showLoginDialog is false, straight from the WinINet
        /// store for the login page. The captured header, possibly null, is stored under the raw
        /// url for the cookie CreateContextAsync overload. No cookies gives a logged warning and a
        /// null container, and a null SiteInformation surfaces as an exception to the caller.
        /// </summary>
        public async static Task<CookieContainer> GetCookiesAsync(string url, bool showLoginDialog = true)
        {
            string siteUrl = UnescapeDataString(url);
            string authority = GetLeftPart(siteUrl);
            var siteInfo = await GetSiteInformationAsync(siteUrl);
            CookieContainer container = new CookieContainer();
            ClaimsLoginDialog loginDialog = new ClaimsLoginDialog(siteUrl, siteInfo.LoginPageUrl);
            CookieCollection cookies = showLoginDialog ?
                await loginDialog.AuthenticateAsync() :
                loginDialog.GetCookies(siteInfo.LoginPageUrl);
            _allCookieHeaders[url] = loginDialog.CookieHeader;
            if (cookies == null)
            {
                LogService.ActiveLogWriter.WriteWarning(Guid.Empty, SR.RootNodeName, SR.SPClaimsContext_GetAuthenticatedCookie_MethodName, new string[] { SR.Authenticated_Cookie_NotFound });
                container = null;
            }
            else
                container.Add(cookies);
            return container;
        }
        /// <summary>
        /// Retries live in GetDocumentAsync; this wrapper only turns any exception that escapes it
        /// into a logged null.
        /// </summary>
        public async Task<XPathDocument> GetDocumentAsyncWithRetry(string relativeUrl, CancellationToken token = default(CancellationToken))
        {
            try
            {
                return await GetDocumentAsync(relativeUrl, token);
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetDocumentAsyncWithRetry_WebSvcOpName, new string[] { ex.Message });
                return null;
            }
        }
        /// <summary>
        /// Walks encodeAlphabet one character at a time, inserting SR.percent before every
        /// occurrence of that character in the evolving string. It then applies
        /// HttpUtility.UrlEncode and turns SR.percent28 and SR.percent29 back into
        /// SR.openparanthesis and SR.closeparanthesis. The replacements run in sequence, so text
        /// inserted for one character is seen by the replacements for later characters.
        /// </summary>
        public static string UrlEncode(string url)
        {
            string encodeAlphabet = SR._1_2_3_4_5_6_7_8_9_aAbBcCdDeEfFgGhHiIjJkKlLmMnNoOpPqQrRsStTuUvVwWxXyYzZ_;
            for (int i = 1; i <= encodeAlphabet.Length; i++)
            {
                url = url.Replace(encodeAlphabet.Substring(i - 1, 1), SR.percent + encodeAlphabet.Substring(i - 1, 1));
            }
            string encodedURI = HttpUtility.UrlEncode(url);
            encodedURI = encodedURI.Replace(SR.percent28, SR.openparanthesis);
            encodedURI = encodedURI.Replace(SR.percent29, SR.closeparanthesis);
            return encodedURI;
        }
        /// <summary>
        /// Builds a SOAP envelope around the encoded fileUrl and the requested version and posts it
        /// to URL with SR.Versions_asmx appended. SR.__latest sends an empty version value, and any
        /// other version is prefixed with SR.AsterickPlus. Sending goes through the static
        /// CurrentContext, and an empty Response comes back when it is null. A failed status fills
        /// only error and statusCode; a success fills statusCode, httpCode and the raw body in
        /// JSON; an exception returns whatever was filled so far.
        /// </summary>
        public async Task<Response> DownloadDocumentAsync(string URL, string fileUrl, string fileVersion)
        {
            var _response = new Response();
            try
            {
                if (CurrentContext != null)
                {
                    StringBuilder postData = new StringBuilder();
                    String strMetadata = "";
                    string method = SR.CopyWebSvs_MethodName;
                    postData.AppendFormat(SR.CopyWebSvc_CopyIntoItemsParameters, UrlEncode(fileUrl));
                    postData.AppendFormat(SR.CopyWebSvc_CopyParameters, SR.InformationLevel, fileVersion == SR.__latest ? "" : SR.AsterickPlus + fileVersion);
                    StringBuilder postDataBuilder = new StringBuilder();
                    // An empty _fullVersion falls back to SR.SPWeb_DisplayName in the envelope
                    // header.
                    postDataBuilder.AppendFormat(SR.CopyWebSvcFormat, UrlEncode(method), (string.IsNullOrWhiteSpace(_fullVersion) ? SR.SPWeb_DisplayName : _fullVersion));
                    postDataBuilder.Append(SR.CopyWebSvcBegin);
                    postDataBuilder.Append(postData.ToString() + SR.CopyWebSvcEnd);
                    HttpRequestMessage request = new HttpRequestMessage(HttpMethod.Post, URL);
                    var formDigest = await CurrentContext.GetFormDigestAsync().ConfigureAwait(false);
                    StringContent content = new StringContent(postDataBuilder.ToString(), Encoding.UTF8, SR.TextXml);
                    content.Headers.Add(SR.SOAPAction, SR.SOAPAction_Value);
                    content.Headers.ContentType.MediaType = SR.TextXml;
                    // ExpectContinue on DefaultRequestHeaders stays set for every later request
                    // through CurrentContext, not just this POST.
                    CurrentContext.DefaultRequestHeaders.ExpectContinue = true;
                    string rpcUrl = URL.TrimEnd('/') + SR.Versions_asmx;
                    using (HttpResponseMessage response = await CurrentContext.PostAsync(rpcUrl, content))
                    {
                        if (!response.IsSuccessStatusCode)
                        {
                            _response.error = response.ReasonPhrase;
                            _response.statusCode = response.StatusCode;
                            return _response;
                        }
                        _response.statusCode = response.StatusCode;
                        _response.httpCode = (int)response.StatusCode;
                        using (HttpContent responseContent = response.Content)
                        {
                            _response.JSON = await responseContent.ReadAsStringAsync().ConfigureAwait(false);
                        }
                    }
                }
                return _response;
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetDocumentAsyncWithRetry_WebSvcOpName, new string[] { ex.Message });
                return _response;
            }
        }
        /// <summary>
        /// Same retry and back-off rules as GetDocumentAsync, but it returns the
        /// HttpResponseMessage itself, so on success or 404 the caller owns it and must dispose it.
        /// Used-up attempts, a cancelled wait or any exception give null. completionOption goes
        /// straight to GetAsync, so ResponseHeadersRead lets the caller stream the body.
        /// </summary>
        public async Task<HttpResponseMessage> GetAsyncWithRetry(string relativeUrl, HttpCompletionOption completionOption, CancellationToken token)
        {
            int retryAttempts = 0;
            int backoffInterval = delay;
            while (retryAttempts < retryCount)
            {
                try
                {
                    var response = await GetAsync(relativeUrl, completionOption);
                    if (response.IsSuccessStatusCode)
                    {
                        return response;
                    }
                    else
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.SPClaimsContext_GetDocumentAsyncOpName, new string[] { response.StatusCode.ToString(), response.ReasonPhrase, response.RequestMessage.RequestUri.ToString() });
                        if (response != null && (response.StatusCode == (HttpStatusCode)429 || response.StatusCode == HttpStatusCode.ServiceUnavailable))
                        {
                            Interlocked.Exchange(ref _isThrottled, 1);
                            bool cancelled = token.WaitHandle.WaitOne(backoffInterval);
                            if (cancelled)
                            {
                                break;
                            }
                            retryAttempts++;
                            backoffInterval = backoffInterval * 2;
                        }
                        else if (response != null && response.StatusCode == HttpStatusCode.NotFound)
                        {
                            return response;
                        }
                        else
                        {
                            retryAttempts++;
                            backoffInterval = backoffInterval * 2;
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.SPClaimsContext_GetAsyncWithRetry_OpName, new string[] { ex.Message });
                    return null;
                }
            }
            return null;
        }
        public async static Task<SPClaimsContext> CreateContextAsync(string url, ICredentials credentials)
        {
            IntializeNamespaces();
            string siteUrl = UnescapeDataString(url);
            string authority = GetLeftPart(siteUrl);
            var siteInfo = await GetSiteInformationAsync(siteUrl);
            HttpClientHandler handler = new HttpClientHandler { Credentials = credentials };
            int layoutsIndex = siteUrl.IndexOf(SR._layoutsoverridesssp, StringComparison.InvariantCultureIgnoreCase);
            if (layoutsIndex > -1)
                siteUrl = siteUrl.Substring(0, layoutsIndex);
            siteUrl = siteUrl.TrimEnd('/');
            string serverRelativeUrl = await GetServerRelativeUrlAsync(siteUrl, handler, siteInfo.IncludeFormsAuthHeaders);
            if (!string.IsNullOrWhiteSpace(serverRelativeUrl))
                siteUrl = authority + serverRelativeUrl;
            ProgressMessageHandler progressMessageHandler = new ProgressMessageHandler(handler);
            SPClaimsContext context = new SPClaimsContext(new Uri(siteUrl), progressMessageHandler, siteInfo);
            // The flag must be copied before AssociateRequestHeadersWithConfiguration reads it on
            // the next line.
            context._includeFormsAuthAcceptedHeader = siteInfo.IncludeFormsAuthHeaders;
            context.AssociateRequestHeadersWithConfiguration(context);
            context.AssociateDefaultRequestHeadersForConnection(context);
            context._fullVersion = siteInfo.Version;
            context.GetSharePointVersion(siteInfo.Version, context);
            await context.MountAsync();
            _currentContext = context;
            return context;
        }
        private string GetValue(string response, string property, bool appendEqualto)
        {
            int startIndex = 0;
            int start = 0;
            int endint = 0;
            string propertyName = null;
            if (appendEqualto)
            {
                propertyName = property + SR.equalto;
            }
            else
            {
                propertyName = property;
            }
            start = response.IndexOf(propertyName);
            if (-1 == start)
            {
                return "";
            }
            startIndex = start + property.Length + 1;
            endint = response.IndexOf(SR.AmpersandChar, start);
            if (start > 0)
            {
                return SR.appendquestion;
            }
            else
                return response.Substring(startIndex, endint - startIndex).Trim();
        }
        /// <summary>
        /// The substring tests run in a fixed order, so a header naming both SR.nego and SR.ntlm
        /// yields Negotiate; a header matching none, or a null or empty one, yields Unknown.
        /// </summary>
        private WindowsAuthenticationType GetAuthenticationType(string wwwAuthenticate)
        {
            WindowsAuthenticationType authenticationTypeUsed = WindowsAuthenticationType.Unknown;
            if (!string.IsNullOrEmpty(wwwAuthenticate))
            {
                if (wwwAuthenticate.IndexOf(SR.nego, StringComparison.InvariantCultureIgnoreCase) >= 0)
                {
                    authenticationTypeUsed = WindowsAuthenticationType.Negotiate;
                }
                else if (wwwAuthenticate.IndexOf(SR.ntlm, StringComparison.InvariantCultureIgnoreCase) >= 0)
                {
                    authenticationTypeUsed = WindowsAuthenticationType.Ntlm;
                }
                else if (wwwAuthenticate.IndexOf(SR.basic, StringComparison.InvariantCultureIgnoreCase) >= 0)
                {
                    authenticationTypeUsed = WindowsAuthenticationType.Basic;
                }
                else if (wwwAuthenticate.IndexOf(SR.digest, StringComparison.InvariantCultureIgnoreCase) >= 0)
                {
                    authenticationTypeUsed = WindowsAuthenticationType.Digest;
                }
                else
                {
                    authenticationTypeUsed = WindowsAuthenticationType.Unknown;
                }
            }
            return authenticationTypeUsed;
        }
        /// <summary>
        /// Sends a synchronous SR.head request with the credentials registered under the scheme
        /// that matches AuthenticationType; Unknown passes the raw credentials and logs a warning.
        /// The cast to NetworkCredential throws for other credential types, and the outer catch
        /// logs it. A SR.SetCookie2 value is cut at its first ';' and stored for the site's root
        /// URI, both on success and in a 401 or 403 WebException. On success it is kept only when
        /// its name, unescaped, differs from siteUrl plus SR.ampempty; the result is null when
        /// nothing is captured, and the response is closed on every path.
        /// </summary>
        private CookieContainer GetISAAuthentiatedCookie(string siteUrl, ICredentials _credentials)
        {
            CookieContainer authCookie = null;
            string strContent = string.Empty;
            HttpWebRequest request = null;
            HttpWebResponse response = null;
            CredentialCache nc = null;
            try
            {
                nc = new CredentialCache();
                request = (HttpWebRequest)WebRequest.Create(siteUrl);
                switch (AuthenticationType)
                {
                    case WindowsAuthenticationType.Basic:
                        nc.Add(new Uri(siteUrl), SR.basic, (NetworkCredential)_credentials);
                        request.Credentials = nc;
                        request.PreAuthenticate = true;
                        break;
                    case WindowsAuthenticationType.Digest:
                        nc.Add(new Uri(siteUrl), SR.digest, (NetworkCredential)_credentials);
                        request.Credentials = nc;
                        request.PreAuthenticate = true;
                        break;
                    case WindowsAuthenticationType.Ntlm:
                        nc.Add(new Uri(siteUrl), SR.ntlm, (NetworkCredential)_credentials);
                        request.Credentials = nc;
                        request.PreAuthenticate = false;
                        request.UnsafeAuthenticatedConnectionSharing = true;
                        break;
                    case WindowsAuthenticationType.Negotiate:
                        nc.Add(new Uri(siteUrl), SR.nego, (NetworkCredential)_credentials);
                        request.Credentials = nc;
                        request.PreAuthenticate = true;
                        request.UnsafeAuthenticatedConnectionSharing = true;
                        break;
                    default:
                        request.Credentials = _credentials;
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetISAAuthenticationCookie, new string[] { SR.Messages_TailaredAuthenticationType_Warning });
                        break;
                }
                request.Method = SR.head;
                // 1800000 ms is a 30-minute timeout for this synchronous request.
                request.Timeout = 1800000;
                response = (HttpWebResponse)request.GetResponse();
                Uri siteUri = new Uri(siteUrl);
                Uri rootUri = new Uri(siteUri, SR.forwardslash);
                if (response.Headers[SR.SetCookie2] != null)
                {
                    string setcookie = response.Headers.Get(SR.SetCookie2);
                    if (!string.IsNullOrEmpty(setcookie))
                    {
                        try
                        {
                            string setCookie1 = setcookie.Substring(0, setcookie.IndexOf(SR.equalto));
                            if (!string.Equals(siteUrl + SR.ampempty, UnescapeDataString(setCookie1), StringComparison.InvariantCultureIgnoreCase))
                            {
                                authCookie = new CookieContainer();
                                setcookie = setcookie.Split(';')[0];
                                authCookie.SetCookies(rootUri, setcookie);
                            }
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetISAAuthenticationCookie, new string[] { ex.Message });
                        }
                        // Logs only the cookie name, the text before the first '=', never its
                        // value.
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetISAAuthenticationCookie, new string[] { setcookie.Split('=')[0] });
                    }
                    else
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetISAAuthenticationCookie, new string[] { SR.Errors_SetCookieBlank });
                    }
                }
            }
            catch (WebException webEx)
            {
                if (webEx.Response != null)
                {
                    try
                    {
                        response = (HttpWebResponse)webEx.Response;
                        if (response != null)
                        {
                            if (response.StatusCode == HttpStatusCode.Unauthorized || response.StatusCode == HttpStatusCode.Forbidden)
                            {
                                Uri siteUri = new Uri(siteUrl);
                                Uri rootUri = new Uri(siteUri, SR.forwardslash);
                                if (response.Headers[SR.SetCookie2] != null)
                                {
                                    string setcookie = response.Headers.Get(SR.SetCookie2);
                                    if (!string.IsNullOrEmpty(setcookie))
                                    {
                                        try
                                        {
                                            authCookie = new CookieContainer();
                                            setcookie = setcookie.Split(';')[0];
                                            authCookie.SetCookies(rootUri, setcookie);
                                        }
                                        catch (Exception ex)
                                        {
                                            LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetISAAuthenticationCookie, new string[] { ex.Message });
                                        }
                                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetISAAuthenticationCookie, new string[] { setcookie.Split('=')[0] });
                                    }
                                    else
                                    {
                                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetISAAuthenticationCookie, new string[] { SR.Errors_SetCookieBlank });
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetISAAuthenticationCookie, new string[] { SR.Errors_Content_GetISAAuthenticationCookie, ex.Message });
                    }
                }
                else
                {
                    LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetISAAuthenticationCookie, new string[] { SR.Errors_Content_GetCookieEX, webEx.Message });
                }
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.RootNodeName, SR.Errors_GetISAAuthenticationCookie, new string[] { ex.Message });
            }
            finally
            {
                if (response != null)
                {
                    response.Close();
                    response = null;
                }
            }
            return authCookie;
        }
        /// <summary>
        /// Maps the version string's prefix to a family, and the first match wins. In the SR.v15
        /// branch the fourth '.'-separated field is read as a build number, where a build above
        /// 6000 maps to SharePointOnline and 6000 or below to SharePoint2016; fields a.b.c.6100
        /// give SharePointOnline and a.b.c.5000 give SharePoint2016. Fewer than four fields there,
        /// a non-numeric build or a null Version throws; any unmatched prefix falls back to
        /// SharePointOnline.
        /// </summary>
        private void GetSharePointVersion(string Version, SPClaimsContext context)
        {
            if (Version.StartsWith(SR.v16))
            {
                context._versionFamily = SPVersionFamily.SharePointOnline;
            }
            else if (Version.StartsWith(SR.v15))
            {
                string[] versionArray = Version.Split('.');
                int buildNumber = Convert.ToInt32(versionArray[3]);
                if (buildNumber > 6000)
                {
                    context._versionFamily = SPVersionFamily.SharePointOnline;
                }
                else
                    context._versionFamily = SPVersionFamily.SharePoint2016;
            }
            else if (Version.StartsWith(SR.v14))
            {
                context._versionFamily = SPVersionFamily.SharePoint2013;
            }
            else if (Version.StartsWith(SR.v12))
            {
                context._versionFamily = SPVersionFamily.SharePoint2010;
            }
            else if (Version.StartsWith(SR.v11))
            {
                context._versionFamily = SPVersionFamily.SharePoint2007;
            }
            else if (Version.StartsWith(SR.v066))
            {
                context._versionFamily = SPVersionFamily.SharePoint2003;
            }
            else
            {
                context._versionFamily = SPVersionFamily.SharePointOnline;
            }
        }
        /// <summary>
        /// Reads CookieContainer's non-public field named by SR.table as a Hashtable of domain
        /// entries, then each entry's non-public SR.list field as a SortedList of
        /// CookieCollections, and flattens every cookie into one collection. When the container's
        /// non-public layout differs from that, GetField returns null or a cast fails, and the call
        /// throws.
        /// </summary>
        public static CookieCollection GetContainerCookies(CookieContainer CookiesData)
        {
            CookieCollection cookies = new CookieCollection();
            Hashtable table = (Hashtable)CookiesData.GetType().GetField(SR.table, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(CookiesData);
            foreach (DictionaryEntry item in table)
            {
                SortedList sortedlist = (SortedList)item.Value.GetType().GetField(SR.list, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(item.Value);
                foreach (var links in sortedlist)
                {
                    CookieCollection colCookies = (CookieCollection)((DictionaryEntry)links).Value;
                    foreach (Cookie c in colCookies)
                    {
                        cookies.Add(c);
                    }
                }
            }
            return cookies;
        }
        /// <summary>
        /// Same build order as the credential overload, but the handler carries the given cookie
        /// container. Before mounting, the context takes the cookie header GetCookiesAsync stored
        /// under the exact same url string, or null when none was stored.
        /// </summary>
        public async static Task<SPClaimsContext> CreateContextAsync(string url, CookieContainer cookieContainer)
        {
            IntializeNamespaces();
            string siteUrl = UnescapeDataString(url);
            string authority = GetLeftPart(siteUrl);
            var siteInfo = await GetSiteInformationAsync(siteUrl);
            HttpClientHandler handler = new HttpClientHandler { CookieContainer = cookieContainer };
            int layoutsIndex = siteUrl.IndexOf(SR._layoutsoverridesssp, StringComparison.InvariantCultureIgnoreCase);
            if (layoutsIndex > -1)
                siteUrl = siteUrl.Substring(0, layoutsIndex);
            siteUrl = siteUrl.TrimEnd('/');
            string serverRelativeUrl = await GetServerRelativeUrlAsync(siteUrl, handler, siteInfo.IncludeFormsAuthHeaders);
            if (!string.IsNullOrWhiteSpace(serverRelativeUrl))
                siteUrl = authority + serverRelativeUrl;
            ProgressMessageHandler progressMessageHandler = new ProgressMessageHandler(handler);
            SPClaimsContext context = new SPClaimsContext(new Uri(siteUrl), progressMessageHandler, siteInfo);
            context._includeFormsAuthAcceptedHeader = siteInfo.IncludeFormsAuthHeaders;
            context.AssociateRequestHeadersWithConfiguration(context);
            context.AssociateDefaultRequestHeadersForConnection(context);
            context._fullVersion = siteInfo.Version;
            context.GetSharePointVersion(siteInfo.Version, context);
            if (_allCookieHeaders != null && _allCookieHeaders.Count > 0)
            {
                string cookieHeader = _allCookieHeaders.Where(m => m.Key == url).Select(m => m.Value).FirstOrDefault();
                context._cookieHeader = cookieHeader;
            }
            await context.MountAsync();
            _currentContext = context;
            return context;
        }

        /// <summary>
        /// Always copies the handler's credentials, and copies its cookie container only when there
        /// is one, so the SOAP proxy shares the same container object; proxies that implement
        /// IHttpWebRequestConfiguration also get the forms-header flag.
        /// </summary>
        public void Configure(SoapHttpClientProtocol protocol)
        {
            protocol.Credentials = Handler.Credentials;
            if (Handler.CookieContainer != null)
            {
                protocol.CookieContainer = Handler.CookieContainer;
            }
            IHttpWebRequestConfiguration iWebRequestConfig = null;
            if (protocol is IHttpWebRequestConfiguration)
            {
                iWebRequestConfig = (IHttpWebRequestConfiguration)protocol;
            }
            if (iWebRequestConfig != null)
            {
                iWebRequestConfig.IncludeFormsAuthAcceptedHeader = _includeFormsAuthAcceptedHeader;
            }
        }
        /// <summary>
        /// Adds the same forms header value the HttpClient side sends; WebHeaderCollection.Add
        /// appends, so each request should be configured once.
        /// </summary>
        public void Configure(WebRequest request)
        {
            if (_includeFormsAuthAcceptedHeader)
            {
                request.Headers.Add(SR.X_FORMS_BASED_AUTH_ACCEPTED, SR.X_FORMS_BASED_AUTH_ACCEPTED_HEADER_VALUE);
            }
            else
            {
                request.Headers.Add(SR.X_FORMS_BASED_AUTH_ACCEPTED, SR.X_FORMS_BASED_AUTH_ACCEPTED_HEADER_DEFAULT_VALUE);
            }
        }
        /// <summary>
        /// Interactive sign-in: a WPF window hosts a WebBrowser on the login page, and after each
        /// navigation that lands on the login page's host the browser cookie store is read through
        /// ClaimsCookieReader. The first cookie set containing a FedAuth entry is kept, the window
        /// closes and further navigation is cancelled.
        /// </summary>
        private sealed class ClaimsLoginDialog
        {
            private const string WR_METHOD_OPTIONS = "OPTIONS";
            private const string FED_AUTH_COOKIE_NAME = "FedAuth";
            private const string CLAIM_HEADER_RETURN_URL = "X-Forms_Based_Auth_Return_Url";
            private const string CLAIM_HEADER_AUTH_REQUIRED = "X-FORMS_BASED_AUTH_REQUIRED";
            private const string WWW_Authenticate = "WWW-Authenticate";
            private const string IIS_Server = "Server";
            private const string SP_Version = "MicrosoftSharePointTeamServices";
            private const string MSG_REQUIRED_SITE_URL = "The Site URL is required.";
            private const string MSG_NOT_CLAIM_SITE = "The requested site does not appear to have claims enabled or the Login Url been set.";
            const int DEFAULT_POP_UP_WIDTH = 700;
            const int DEFAULT_POP_UP_HEIGHT = 500;
            private readonly string _siteUrl;
            private readonly string _loginPageUrl;
            /// <summary>
            /// Written by GetCookies and read back after the window closes; closing the dialog
            /// before sign-in leaves both null.
            /// </summary>
            CookieCollection _cookies = null;
            string _cookieHeader = null;
            internal ClaimsLoginDialog(string siteUrl, string loginPageUrl)
            {
                this._siteUrl = siteUrl;
                this._loginPageUrl = loginPageUrl;
            }
            /// <summary>
            /// Throws ApplicationException when there is no login page URL. The window runs modally
            /// inside Dispatcher.InvokeAsync, so the await finishes only after ShowDialog returns;
            /// exceptions while showing it are logged, and _cookies is returned as it stands.
            /// </summary>
            internal async Task<CookieCollection> AuthenticateAsync()
            {
                if (string.IsNullOrEmpty(_loginPageUrl)) throw new ApplicationException(SR.ClaimsLoginDialog_Authenticate_Exception_1);
                await Application.Current.Dispatcher.InvokeAsync(() =>
                {
                    try
                    {
                        Window loginWindow = new Window();
                        loginWindow.Width = DEFAULT_POP_UP_WIDTH;
                        loginWindow.Height = DEFAULT_POP_UP_HEIGHT;
                        loginWindow.WindowStartupLocation = WindowStartupLocation.CenterScreen;
                        loginWindow.Title = _siteUrl;
                        loginWindow.WindowState = WindowState.Normal;
                        Uri loginPageUri = new Uri(_loginPageUrl);
                        WebBrowser browser = new WebBrowser();
                        browser.Navigated += (sender, e) =>
                        {
                            // Hosts are compared case-insensitively, so pages on other hosts
                            // reached during sign-in are ignored until the browser returns to the
                            // login host.
                            if (string.Equals(e.Uri.Host, loginPageUri.Host, StringComparison.InvariantCultureIgnoreCase))
                                _cookies = GetCookies(_loginPageUrl);
                            if (_cookies != null) loginWindow.Close();
                        };
                        browser.Navigating += (sender, e) =>
                        {
                            // Once cookies are captured, any navigation that starts before the
                            // window finishes closing is cancelled.
                            if (_cookies != null)
                                e.Cancel = true;
                        };
                        // Navigation starts on Loaded, so the browser is already part of a shown
                        // window.
                        loginWindow.Loaded += (sender, e) =>
                        {
                            browser.Navigate(_loginPageUrl);
                        };
                        System.Windows.Controls.DockPanel panel = new System.Windows.Controls.DockPanel();
                        panel.Children.Add(browser);
                        loginWindow.Content = panel;
                        loginWindow.ShowDialog();
                        // The browser is disposed after the modal window returns, on the same
                        // dispatcher thread that created it.
                        browser.Dispose();
                        browser = null;
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.ClaimsLoginDialog_RootNodeName, SR.ClaimsLoginDialog_Authenticate_Exception_2, new string[] { ex.Message });
                    }
                });
                return _cookies;
            }
            /// <summary>
            /// Reads cookies for the root of url, not its full path; the WinINet header includes
            /// HttpOnly cookies and is accepted only when some ';'-separated entry, trimmed, starts
            /// with FedAuth. An accepted header has SR.httpscolon and SR.httpcolon replaced by
            /// SR.Comma, is kept as CookieHeader and is parsed by CookieContainer.SetCookies into a
            /// collection scoped to the root URI. Blank input, no cookies, no FedAuth entry or a
            /// parse error return null, and the no-FedAuth case traces only cookie names.
            /// </summary>
            public CookieCollection GetCookies(string url)
            {
                if (string.IsNullOrWhiteSpace(url))
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.ClaimsLoginDialog_RootNodeName, SR.ClaimsLoginDialog_Authenticate_Exception_2, new string[] { SR.ClaimsLoginDialog_GetCookies_Exception_1 });
                    return null;
                }
                else
                {
                    try
                    {
                        Uri uri = new Uri(url);
                        Uri authUri = new Uri(uri, SR.forwardslash);
                        string cookieHeader = ClaimsCookieReader.GetCookieHeader(authUri.ToString());
                        if (string.IsNullOrEmpty(cookieHeader))
                        {
                            LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.ClaimsLoginDialog_RootNodeName, SR.ClaimsLoginDialog_Authenticate_Exception_2, new string[] { SR.ClaimsLoginDialog_GetCookies_Exception_2 }));
                            return null;
                        }
                        else
                        {
                            string[] entries = cookieHeader.Split(';');
                            if (string.IsNullOrEmpty(entries.FirstOrDefault(cookie => cookie.Trim().StartsWith(FED_AUTH_COOKIE_NAME))))
                            {
                                string cookieNames = string.Join(";", entries.Select(cookie => cookie.Split('=')[0].Trim()));
                                LogService.Trace(() => LogService.ActiveLogWriter.WriteLine(Guid.Empty, SR.ClaimsLoginDialog_RootNodeName, SR.ClaimsLoginDialog_Authenticate_Exception_2, new string[] { SR.ClaimsLoginDialog_GetCookies_Exception_3, cookieNames }));
                                return null;
                            }
                            else
                            {
                                cookieHeader = cookieHeader.Replace(SR.httpscolon, SR.Comma).Replace(SR.httpcolon, SR.Comma);
                                _cookieHeader = cookieHeader;
                                CookieContainer cookieContainer = new CookieContainer();
                                cookieContainer.SetCookies(authUri, cookieHeader);
                                var cookieCollection = cookieContainer.GetCookies(authUri);
                                return cookieCollection;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.ClaimsLoginDialog_RootNodeName, SR.ClaimsLoginDialog_Authenticate_Exception_2,
                         new string[] { url, ex.Message });
                    }
                    return null;
                }
            }
            public string CookieHeader => _cookieHeader;
        }
        /// <summary>
        /// Calls WinINet directly so cookies stored by the WebBrowser control, HttpOnly ones
        /// included, can be read from managed code.
        /// </summary>
        private sealed class ClaimsCookieReader
        {
            private const int INTERNET_COOKIE_HTTPONLY = 0x00002000;
            private const int INTERNET_OPTION_END_BROWSER_SESSION = 42;
            [DllImport("wininet.dll", SetLastError = true)]
            private static extern bool InternetGetCookieEx(string url, string cookieName,
                              StringBuilder cookieData, ref int size, int flags, IntPtr pReserved);
            [DllImport("wininet.dll", SetLastError = true)]
            private static extern bool InternetSetOption(IntPtr hInternet, int dwOption,
                                                                  IntPtr lpBuffer, int lpdwBufferLength);
            /// <summary>
            /// Tries a 512-character buffer first; when WinINet reports the buffer too small, size
            /// holds the needed length and a second call uses a buffer of that size. A negative
            /// size or a second failure, such as when no cookies exist for url, returns null.
            /// </summary>
            internal static string GetCookieHeader(string url)
            {
                int size = 512;
                StringBuilder cookieData = new StringBuilder(size);
                if (!InternetGetCookieEx(url, null, cookieData, ref size, INTERNET_COOKIE_HTTPONLY, IntPtr.Zero))
                {
                    if (size < 0) return null;
                    cookieData = new StringBuilder(size);
                    if (!InternetGetCookieEx(url, null, cookieData, ref size, INTERNET_COOKIE_HTTPONLY, IntPtr.Zero))
                        return null;
                }
                return cookieData.ToString();
            }
            /// <summary>
            /// Passes INTERNET_OPTION_END_BROWSER_SESSION with a null handle, which tells WinINet
            /// to end the browser session for this process and drop its session cookies; it returns
            /// the call's result, or false when the call throws.
            /// </summary>
            internal static bool EndBrowserSession()
            {
                bool sessionEnded = true;
                try
                {
                    sessionEnded = InternetSetOption(IntPtr.Zero, INTERNET_OPTION_END_BROWSER_SESSION, IntPtr.Zero, 0);
                }
                catch (Exception ex)
                {
                    sessionEnded = false;
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, SR.ClaimsCookieReader_RootNodeName, SR.ClaimsCookieReader_EndBrowserSession_Exception_1, new string[] { ex.Message });
                }
                return sessionEnded;
            }
        }
        /// <summary>
        /// Parses a context-info response. LibraryVersion falls back to
        /// SR.LibraryVersionErrors_5_0_2_12 when its node is blank, while FormDigestValue is kept
        /// as found, possibly empty, leaving the blank check to GetFormDigestAsync.
        /// </summary>
        public sealed class ContextInformation
        {
            internal ContextInformation(XPathDocument document)
            {
                XPathNavigator navigator = document.CreateNavigator();
                string version = navigator.SelectSingleNode(XPaths.LibraryVersion, SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                if (string.IsNullOrWhiteSpace(version))
                    LibraryVersion = SR.LibraryVersionErrors_5_0_2_12;
                else
                    LibraryVersion = version;
                FormDigestValue = navigator.SelectSingleNode(XPaths.FormDigestValue, SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            }
            public string LibraryVersion { get; private set; }
            public string FormDigestValue { get; private set; }
        }
        /// <summary>
        /// Stamps the UTC creation time; IsExpired turns true once at least SR._25 times SR._60
        /// seconds have passed. Using UTC keeps daylight-saving shifts out of the age calculation.
        /// </summary>
        internal sealed class FormDigestCache
        {
            private readonly DateTime _cacheTime = DateTime.UtcNow;
            internal FormDigestCache(string formDigest)
            {
                FormDigestValue = formDigest;
            }
            internal string FormDigestValue { get; private set; }
            internal bool IsExpired
            {
                get
                {
                    return (DateTime.UtcNow.Subtract(_cacheTime).TotalSeconds >= SR._25 * SR._60);
                }
            }
        }
        /// <summary>
        /// Built from the anonymous probe's response headers, matching names case-insensitively.
        /// When a header is absent, FirstOrDefault returns a default pair whose Value is null,
        /// which is what each null check detects, and the property stays null. Location and the
        /// version header keep only their first value, while all WWW-Authenticate values are joined
        /// with SR.Comma.
        /// </summary>
        public sealed class SiteInformation
        {
            internal SiteInformation(HttpResponseHeaders headers)
            {
                var loginPageUrl = headers.FirstOrDefault(h => h.Key.Equals(SR.Location, StringComparison.InvariantCultureIgnoreCase));
                if (loginPageUrl.Value != null) LoginPageUrl = loginPageUrl.Value.FirstOrDefault();

                var version = headers.FirstOrDefault(h => h.Key.Equals(SR.MicrosoftSharePointTeamServices, StringComparison.InvariantCultureIgnoreCase));
                if (version.Value != null) Version = version.Value.FirstOrDefault();

                var wwwAuthenticateHeader = headers.FirstOrDefault(h => h.Key.Equals(SR.WWWAuthenticate, StringComparison.InvariantCultureIgnoreCase));
                if (wwwAuthenticateHeader.Value != null) WWWAuthenticate = string.Join(SR.Comma, wwwAuthenticateHeader.Value);
            }
            public string LoginPageUrl { get; private set; }
            public string Version { get; private set; }
            /// <summary>
            /// The only publicly settable property: GetSiteInformationAsync sets it, and
            /// CreateContextAsync copies it into the context's forms-header flag and passes it to
            /// GetServerRelativeUrlAsync.
            /// </summary>
            public bool IncludeFormsAuthHeaders { get; set; }
            public string WWWAuthenticate { get; private set; }
        }
    }
}
