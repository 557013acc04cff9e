/*
 * Wraps an HttpClient with OAuth2 bearer authentication and a retry loop for calls to one service
 * URL. A context is built by CreateContextCore, which authenticates through the
 * ClientApplicationContext and creates a ContextCore carrying the token. GetAsync and PostAsync
 * both pass a request delegate to GetAsyncWithRetry, which handles throttling, authorization
 * failures and exceptions. On a 401 or 403 it asks the shared GlobalRefresher to refresh this
 * context. RefreshContextAsync then re-authenticates, swaps in a new ContextCore and disposes the
 * old one, so later delegate calls read the replacement core.
 */
using Microsoft.Identity.Client;
using System;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Net.Http.Handlers;
using System.Threading;
using System.Threading.Tasks;
using Pelvera.SharePoint.Core.EnterpriseLibrary.ExceptionHandling;


namespace Pelvera.SharePoint.Core
{
    public class ClaimsContext : IContextRefreshable, IDisposable
    {
        /// <summary>
        /// Chooses whether RefreshContextAsync re-authenticates, which happens only for OAuth2, and
        /// feeds IsRefreshSupported.
        /// </summary>
        protected readonly SPAuthenticationMode contextAuthMode = SPAuthenticationMode.None;
        /// <summary>
        /// Base wait before a retry, multiplied by 1000 in GetAsyncWithRetry so it is used as
        /// milliseconds.
        /// </summary>
        public const int STANDARD_RETRY_DELAY_SECONDS = 80;
        /// <summary>
        /// Upper bound on loop passes in GetAsyncWithRetry, so at most four requests are made for
        /// one call.
        /// </summary>
        public const int STANDARD_RETRY_ATTEMPT_COUNT = 4;
        protected string _accessToken = null;
        protected string _accountName = null;
        protected string _tenantId = null;
        /// <summary>
        /// The HttpClient every request goes through; RefreshContextAsync replaces it and Dispose
        /// sets it to null.
        /// </summary>
        protected ContextCore _core = null;
        protected AuthenticationResult _authResult = null;
        protected ClientApplicationContext _appContext;
        protected readonly Uri _serviceUrl;
        protected readonly string[] _scopes;


        static ClaimsContext()
        {
            // One refresher is shared by every ClaimsContext in the process, and GetAsyncWithRetry
            // calls it on a 401 or 403.
            GlobalRefresher = new ContextRefresherService();
        }

        /// <summary>
        /// Leaves _core, _appContext and _scopes unset, so GetAsync or PostAsync would fail until a
        /// derived class supplies a core.
        /// </summary>
        protected ClaimsContext(Uri serviceUrl, SPAuthenticationMode mode)
        {
            _serviceUrl = serviceUrl;
            contextAuthMode = mode;
        }

        protected ClaimsContext(Uri serviceUrl,
                                ProgressMessageHandler handler,
                                ClientApplicationContext appContext,
                                AuthenticationResult authResult,
                                string[] scopes)
        {
            _serviceUrl = serviceUrl;
            _appContext = appContext;
            _authResult = authResult;
            _scopes = scopes;
            // Caches the account and tenant from the first authentication; RefreshContextAsync
            // updates _authResult but not these fields.
            _accessToken = authResult.AccessToken;
            _accountName = authResult.Account.Username;
            _tenantId = authResult.TenantId;
            contextAuthMode = SPAuthenticationMode.OAuth2;
            _core = new ContextCore(this, serviceUrl, handler);
            // Every request sent through this core carries the bearer token as its default
            // Authorization header.
            _core.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue("Bearer", _accessToken);
            // TryParseAdd does not throw on a malformed value; the User-Agent is then simply left
            // without it.
            _core.DefaultRequestHeaders.UserAgent.TryParseAdd("ISV|Pelvera|" + _appContext.ClientID + "/1.0");
        }

        internal static async Task<ClaimsContext> CreateContextCore(ClientApplicationContext appContext, Uri serviceUrl, string[] scopes)
        {
            // The empty array is passed as the second argument of AuthenticateAsync; a null result
            // makes this factory return null instead of a context.
            var authResult = await appContext.AuthenticateAsync(scopes, new string[0]);
            if (authResult == null)
            {
                return null;
            }

            // ContextCore casts the inner handler to HttpClientHandler, so it must be built from
            // an HttpClientHandler as here.
            var handler = new ProgressMessageHandler(new HttpClientHandler());
            var ctx = new ClaimsContext(serviceUrl, handler, appContext, authResult, scopes);
            return ctx;
        }

        public string TenantId
        {
            get
            {
                return _tenantId;
            }
        }

        public ClientApplicationContext AppContext
        {
            get
            {
                return _appContext;
            }
        }

        public static ContextRefresherService GlobalRefresher { get; private set; }

        /// <summary>
        /// The base class has nothing to mount and reports success at once; derived classes can
        /// override this.
        /// </summary>
        public virtual Task<bool> MountAsync()
        {
            return Task.FromResult(true);
        }
        /// <summary>
        /// Only OAuth2 contexts do work here; every other mode reports success without touching the
        /// core or the token.
        /// </summary>
        public virtual async Task<bool> RefreshContextAsync()
        {
            if (contextAuthMode == SPAuthenticationMode.OAuth2)
            {
                var refreshStatus = false;
                try
                {
                    // Runs the same authentication call as CreateContextCore with the stored
                    // scopes; if it throws, the catch logs the error, keeps the old core and
                    // returns false.
                    this._authResult = await _appContext.AuthenticateAsync(_scopes, new string[0]);
                    var oldContext = this._core;
                    // The new core is assigned before the old one is disposed, so a retry that
                    // reads _core afterwards gets the fresh client. Only the Authorization header
                    // is set on it, not the User-Agent.
                    this._core = new ContextCore(this, this._serviceUrl,
                                                new ProgressMessageHandler(new HttpClientHandler()));
                    this._core.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue("Bearer", this._authResult.AccessToken);
                    if (oldContext != null)
                    {
                        ExceptionLogger.LogInfo(Guid.Empty, "ClaimsContext", "RefreshContext", "Disposing old context");
                        oldContext.Dispose();
                        oldContext = null;
                        ExceptionLogger.LogInfo(Guid.Empty, "ClaimsContext", "RefreshContext", "Disposing old context is completed");
                    }
                    refreshStatus = true;
                }
                catch (Exception ex) {
                    ExceptionLogger.LogError(Guid.Empty, "ClaimsContext", "RefreshContext", "OAuth2", ex.Message);
                }

                return refreshStatus;
            }
            return true;
        }

        /// <summary>
        /// Returns a response on success or on final statuses, and null once attempts run out, on
        /// cancellation or on a non-throttling exception. With the default constants, delaySeconds
        /// holds milliseconds and goes 80000, 160000, 320000 as it doubles after each failed pass.
        /// </summary>
        protected async Task<HttpResponseMessage> GetAsyncWithRetry(string requestUrl, string httpMethodName, CancellationToken token, Func<Task<HttpResponseMessage>> method)
        {
            var attempt = 0;
            var delaySeconds = STANDARD_RETRY_DELAY_SECONDS * 1000;
            HttpResponseMessage msg;
            while (attempt < STANDARD_RETRY_ATTEMPT_COUNT)
            {
                try
                {
                    msg = await method();
                    if (msg.IsSuccessStatusCode)
                    {
                        if (attempt > 0)
                        {
                            ExceptionLogger.LogInfo(Guid.Empty, "ClaimsContext", "SendAsync", httpMethodName, requestUrl, msg.StatusCode.ToString(), "Reattempt succeeded");
                        }
                        return msg;
                    }
                    else
                    {
                        ExceptionLogger.LogWarning(Guid.Empty, "ClaimsContext", "SendAsync", httpMethodName, requestUrl, msg.StatusCode.ToString(), msg.ReasonPhrase, msg.RequestMessage.RequestUri.ToString());
                        // A 429 or 503 sets the shared flag and waits before retrying. The wait is
                        // the Retry-After Delta if present, else a value from the Date branch.
                        // Without that header it waits delaySeconds on the token.
                        if (msg != null)
                        {
                            if (msg.StatusCode == (HttpStatusCode)429 || msg.StatusCode == HttpStatusCode.ServiceUnavailable)
                            {
                                //Setting this indicates a 429 or 503 exception occurred.
                                Interlocked.Exchange(ref s_counter, 1);


                                // Reference : https://social.technet.microsoft.com/wiki/contents/articles/36723.office-365-understanding-rate-limits-and-throttling.aspx
                                TimeSpan retryAfter = new TimeSpan(0);
                                TimeSpan? waitTime = retryAfter;

                                var retryHeaders = msg.Headers.RetryAfter;
                                if (retryHeaders.Delta != null || retryHeaders.Date != null)
                                {
                                    if (retryHeaders.Delta != null)
                                    {
                                        waitTime = retryHeaders.Delta;
                                    }
                                    else if (retryHeaders.Date != null)
                                    {
                                        // When the header carries only a date, the wait is taken
                                        // from that DateTimeOffset's Offset property.
                                        waitTime = retryHeaders.Date.Value.Offset;
                                    }
                                    retryAfter = waitTime.Value;

                                    var retryAfterInMilliseconds = (int)retryAfter.TotalMilliseconds;

                                    // This blocks the calling thread for the whole Retry-After
                                    // period and ignores the cancellation token.
                                    System.Threading.Thread.Sleep(retryAfterInMilliseconds);
                                    ExceptionLogger.LogWarning(Guid.Empty, "ClaimsContext", "SendAsync", httpMethodName, "Finished", retryAfterInMilliseconds.ToString());
                                }
                                else
                                {
                                    // WaitOne returns true if the token is cancelled during the
                                    // wait, which leaves the loop and makes the method return
                                    // null.
                                    if(token.WaitHandle.WaitOne(delaySeconds))
                                    {
                                        break;
                                    }
                                }
                                attempt++;
                                delaySeconds = delaySeconds * 2;
                                continue;
                            }
                        }
                        // The first 401 or 403 triggers one refresh and a retry. If the refresh
                        // fails, control falls to the shared attempt++ below, so attempt ends up
                        // at 2. A later 401 or 403 is returned to the caller as is.
                        if (msg != null && (msg.StatusCode == HttpStatusCode.Forbidden || msg.StatusCode == HttpStatusCode.Unauthorized))
                        {
                            if (attempt == 0)
                            {
                                attempt++;
                                if (await GlobalRefresher.RefreshAsync(this))
                                {
                                    ExceptionLogger.LogInfo(Guid.Empty, "ClaimsContext", "SendAsync", httpMethodName, requestUrl, "Reattempting again");
                                    continue;
                                }
                            }
                            else
                            {
                                return msg;
                            }
                        }
                        else if (msg != null && (msg.StatusCode == HttpStatusCode.BadRequest))
                        {
                            await HandleBadRequestResponse(msg, requestUrl);
                            return msg;
                        }
                        else if (msg != null && msg.StatusCode == HttpStatusCode.NotFound)
                        {
                            return msg;
                        }
                        // Other failure statuses, such as 500, are retried at once with no wait;
                        // only the delay used by later throttling waits doubles.
                        attempt++;
                        delaySeconds = delaySeconds * 2;
                    }
                }
                catch (WebException wx)
                {
                    var httpResponse = wx.Response as HttpWebResponse;
                    if (httpResponse != null)
                    {
                        // A WebException with a 429 or 503 response sleeps delaySeconds and
                        // retries. Any other WebException sets attempt to the limit, so the loop
                        // ends and null is returned.
                        if (httpResponse.StatusCode == (HttpStatusCode)429 || httpResponse.StatusCode == HttpStatusCode.ServiceUnavailable)
                        {
                            ExceptionLogger.LogError(Guid.Empty, "ClaimsContext", "SendAsync", httpMethodName, httpResponse.StatusCode.ToString(), wx.Message, wx.StackTrace);
                            System.Threading.Thread.Sleep(delaySeconds);
                            attempt++;
                            delaySeconds = delaySeconds * 2;
                            continue;
                        }
                    }
                    ExceptionLogger.LogError(Guid.Empty, "ClaimsContext", "SendAsync", "Web", httpMethodName, requestUrl, wx.Message, wx.StackTrace);
                    if (wx.InnerException != null)
                    {
                        var inner = wx.InnerException;
                        ExceptionLogger.LogError(Guid.Empty, "ClaimsContext", "GetAsyncWithRetry", "Web-InnerException", requestUrl, inner.Message);
                    }
                    attempt = STANDARD_RETRY_ATTEMPT_COUNT;
                }
                catch (TaskCanceledException tx)
                {
                    ExceptionLogger.LogError(Guid.Empty, "ClaimsContext", "SendAsync", httpMethodName, "Task Canceled, but will reattempt only once", requestUrl, tx.Message);
                    // Setting attempt to 3 leaves exactly one more pass when the limit is 4,
                    // because the loop test is attempt < STANDARD_RETRY_ATTEMPT_COUNT.
                    attempt = 3;
                }
                catch (Exception ex)
                {
                    ExceptionLogger.LogError(Guid.Empty, "ClaimsContext", "SendAsync", httpMethodName, requestUrl, ex.Message);
                    if (ex.InnerException != null)
                    {
                        var inner = ex.InnerException;
                        ExceptionLogger.LogError(Guid.Empty, "ClaimsContext", "GetAsyncWithRetry", "InnerException", requestUrl, inner.Message);
                    }
                    attempt = STANDARD_RETRY_ATTEMPT_COUNT;
                }
            }
            return null;
        }

        protected virtual async Task HandleBadRequestResponse(HttpResponseMessage response, string requestUrl)
        {
            // Null response or null content yields an empty string, which is logged as "Error
            // message is empty".
            var httpContent = await (response?.Content?.ReadAsStringAsync()) ?? string.Empty;
            ExceptionLogger.LogError(Guid.Empty, "ClaimsContext", "HandleBadRequestResponse", requestUrl, string.IsNullOrWhiteSpace(httpContent) ? "Error message is empty" : httpContent);
        }

        public Task<HttpResponseMessage> GetAsync(string requestUrl, CancellationToken token)
        {
            // ResponseHeadersRead returns once headers arrive, so the body is still streamed and
            // the caller must dispose the response.
            return GetAsyncWithRetry(requestUrl, "GET", token, () => this._core.GetAsync(requestUrl, HttpCompletionOption.ResponseHeadersRead));
        }

        public Task<HttpResponseMessage> PostAsync(string requestUrl, HttpContent content, CancellationToken token)
        {
            // The same HttpContent instance is sent on every retry of this POST.
            return GetAsyncWithRetry(requestUrl, "POST", token, () => this._core.PostAsync(requestUrl, content));
        }
        public async Task<string> GetResponseStringAsync(string relativeUrl, CancellationToken token)
        {
            try
            {
                using (var response = await GetAsync(relativeUrl, token))
                {
                    // A null response, a failure status or a thrown exception all give an empty
                    // string, and the response is disposed in each case.
                    return response?.IsSuccessStatusCode == true ? await response.Content.ReadAsStringAsync() : string.Empty;
                }
            }
            catch(Exception ex) {
                ExceptionLogger.LogError(Guid.Empty, "ClaimsContext", "GetResponseStringAsync", relativeUrl, ex.Message,ex.StackTrace);
            }

            return string.Empty;
        }

        /// <summary>
        /// Safe to call repeatedly, since _core is set to null after its first disposal.
        /// </summary>
        public void Dispose()
        {
            if (_core != null)
            {
                _core.Dispose();
                _core = null;
            }
        }

        public AuthenticationResult AuthResult
        {
            get
            {
                return _authResult;
            }
        }

        bool IContextRefreshable.IsRefreshSupported
        {
            get
            {
                // Reports Federated as refreshable too, although RefreshContextAsync here
                // re-authenticates only for OAuth2.
                return contextAuthMode == SPAuthenticationMode.Federated ||
                       contextAuthMode == SPAuthenticationMode.OAuth2;
            }
        }

        IContextCore IContextRefreshable.CoreContext
        {
            get
            {
                return _core;
            }
        }
        /// <summary>
        /// The HttpClient subclass that RefreshContextAsync swaps out; each instance keeps a back
        /// reference to its owning ClaimsContext and to both layers of its handler chain.
        /// </summary>
        protected sealed class ContextCore : HttpClient, IContextCore
        {
            /// <summary>
            /// A fresh Id for each core, so a core created by a refresh has a different Id from the
            /// one it replaced.
            /// </summary>
            private readonly Guid _id = Guid.NewGuid();
            private readonly ClaimsContext _context;
            internal HttpClientHandler handler;
            internal ProgressMessageHandler ProgressHandler;
            internal ContextCore(ClaimsContext context, Uri serviceUrl, ProgressMessageHandler handler) : base(handler)
            {
                this.BaseAddress = serviceUrl;
                // The 30-minute timeout is why a slow request ends up as a TaskCanceledException
                // in GetAsyncWithRetry rather than hanging.
                this.Timeout = TimeSpan.FromMinutes(30);
                this._context = context;
                this.ProgressHandler = handler;
                // Throws InvalidCastException if the progress handler's inner handler is not an
                // HttpClientHandler.
                this.handler = (HttpClientHandler)this.ProgressHandler.InnerHandler;
            }

            public Guid Id
            {
                get
                {
                    return this._id;
                }
            }

            public ClaimsContext OuterContext
            {
                get
                {
                    return _context;
                }
            }
        }
        /// <summary>
        /// Static flag shared by all instances; GetAsyncWithRetry sets it to 1 atomically whenever
        /// a 429 or 503 response arrives.
        /// </summary>
        protected static int s_counter = 0;
    }
}
