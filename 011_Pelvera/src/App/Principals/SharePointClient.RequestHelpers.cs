/*
 * Sends the SharePoint client's HTTP requests: it builds authentication cookies for a site, loads
 * XML documents, posts a user lookup, runs GET requests with retry and backoff, and reads site
 * information. Most methods catch exceptions, log them and return null or a partly filled result
 * rather than throwing, so callers must check what comes back. GetWithRetryAsync is the GET path
 * with retry logic. It waits and retries on throttling, refreshes credentials once on 401/403, and
 * hands 400 and 404 responses back after logging. The methods share the instance's httpClient, the
 * static settingsCache and the throttleFlag field.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Web;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    public partial class SharePointClient : ConnectorBase, IDisposable
    {
        /// <summary>
        /// Resolves the login page for the unescaped address. Federated sites get their cookies
        /// through an asynchronous acquisition, and other sites get them by parsing the login page
        /// URL. Returns null instead of a container when no cookies were obtained, so callers must
        /// handle a null container.
        /// </summary>
        private static async Task<CookieContainer> GetCookieContainerAsync(string address, bool isFederated)
        {
            string siteUrl = UnescapeUrl(address);
            AuthSession session = await ResolveServerInfoAsync(siteUrl);
            CookieContainer container = new CookieContainer();
            AuthCookieProvider provider = new AuthCookieProvider(siteUrl, session.LoginPageUrl);
            CookieCollection cookies;
            if (isFederated)
            {
                cookies = await provider.AcquireCookiesAsync();
            }
            else
            {
                cookies = provider.ParseCookies(session.LoginPageUrl);
            }
            // The cookie header is cached under the original address before the null check, so an
            // entry is written even when no cookies came back.
            settingsCache[address] = provider.CookieHeader;
            if (cookies == null)
            {
                LogHost.GetLogger().WriteWarning(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fnc(), ResourceStrings.fnd());
                container = null;
            }
            else
            {
                container.Add(cookies);
            }
            return container;
        }

        /// <summary>
        /// Turns any exception from LoadXmlAsync into a logged line and a null result. Callers such
        /// as GetSiteInfoAsync therefore receive null rather than an exception.
        /// </summary>
        internal async Task<XPathDocument> LoadXmlDocumentAsync(string url, CancellationToken cancellationToken)
        {
            try
            {
                return await LoadXmlAsync(url, cancellationToken);
            }
            catch (Exception ex)
            {
                LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fnb(), ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Builds the request body from resource format strings, the encoded user name and an
        /// optional domain, then posts it to the endpoint plus a fixed suffix. On a non-success
        /// status only error and statusCode are set, and httpCode keeps its default. If an
        /// exception is thrown, the result returns with whatever fields were already filled.
        /// </summary>
        internal async Task<ServiceResponse> PostUserQueryAsync(string endpoint, string userName, string domain)
        {
            ServiceResponse result = new ServiceResponse();
            try
            {
                StringBuilder userPart = new StringBuilder();
                string target = ResourceStrings.fmt();
                userPart.AppendFormat(ResourceStrings.fmu(), EncodeSiteUrl(userName));
                // When the domain equals a specific resource value it contributes nothing; any
                // other domain is appended after a prefix.
                userPart.AppendFormat(ResourceStrings.fmv(), ResourceStrings.fmw(), (domain == ResourceStrings.fmx()) ? "" : string.Concat(ResourceStrings.fmy(), domain));

                StringBuilder body = new StringBuilder();
                // A null or whitespace version field falls back to a default version string.
                body.AppendFormat(ResourceStrings.ewy(), EncodeSiteUrl(target), string.IsNullOrWhiteSpace(version) ? ResourceStrings.ewz() : version);
                body.Append(ResourceStrings.exa());
                body.Append(string.Concat(userPart.ToString(), ResourceStrings.fmz()));

                // Awaited to completion before the content is built and sent; its return value is
                // not used here.
                await GetDigestAsync().ConfigureAwait(false);

                StringContent content = new StringContent(body.ToString(), Encoding.UTF8, ResourceStrings.edh());
                content.Headers.Add(ResourceStrings.eqt(), ResourceStrings.edg());
                content.Headers.Add(ResourceStrings.exb(), ResourceStrings.edh());
                // This is set on the shared client's default headers, so it also applies to later
                // requests made through httpClient.
                httpClient.DefaultRequestHeaders.ExpectContinue = true;
                // Trailing slashes are trimmed so the suffix is joined with exactly one separator;
                // for example "a/b/" becomes "a/b" before the suffix is added.
                string requestUrl = string.Concat(endpoint.TrimEnd('/'), ResourceStrings.fna());

                using (HttpResponseMessage response = await httpClient.PostAsync(requestUrl, content))
                {
                    if (!response.IsSuccessStatusCode)
                    {
                        result.error = response.ReasonPhrase;
                        result.statusCode = response.StatusCode;
                        return result;
                    }
                    result.statusCode = response.StatusCode;
                    result.httpCode = (int)response.StatusCode;
                    using (HttpContent responseContent = response.Content)
                    {
                        result.JSON = await responseContent.ReadAsStringAsync().ConfigureAwait(false);
                    }
                }
                return result;
            }
            catch (Exception ex)
            {
                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fnb(), ex.Message);
                return result;
            }
        }

        /// <summary>
        /// The loop allows at most four attempts, counted by retryCount. Throttle waits start at
        /// 80000 ms and double each time: 80 s, then 160 s, 320 s and 640 s. After a fourth
        /// throttled response the loop exits and null is returned. A null return means the request
        /// was abandoned, while a returned non-success response means the caller must inspect it.
        /// </summary>
        internal async Task<HttpResponseMessage> GetWithRetryAsync(string url, HttpCompletionOption completionOption, CancellationToken cancellationToken)
        {
            int retryCount = 0;
            int delay = 80000;
            while (retryCount < 4)
            {
                try
                {
                    HttpResponseMessage response = await httpClient.GetAsync(url, completionOption);
                    if (response.IsSuccessStatusCode)
                    {
                        // A success that follows earlier failures is logged so the recovery is
                        // recorded.
                        if (retryCount > 0)
                        {
                            LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmj(), url, response.StatusCode.ToString(), ResourceStrings.fmk());
                        }
                        return response;
                    }

                    LogHost.GetLogger().WriteWarning(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmj(), url, response.StatusCode.ToString(), response.ReasonPhrase, response.RequestMessage.RequestUri.ToString());

                    if (response != null && (response.StatusCode == (HttpStatusCode)429 || response.StatusCode == HttpStatusCode.ServiceUnavailable))
                    {
                        // The flag is set atomically so other threads can see that throttling
                        // occurred; this method never clears it.
                        Interlocked.Exchange(ref throttleFlag, 1);
                        // WaitOne returns true if the token is signalled during the wait, so a
                        // cancellation ends the wait early and the method returns null.
                        bool cancelled = cancellationToken.WaitHandle.WaitOne(delay);
                        if (cancelled)
                        {
                            return null;
                        }
                        retryCount++;
                        delay *= 2;
                    }
                    else if (response != null && (response.StatusCode == HttpStatusCode.Forbidden || response.StatusCode == HttpStatusCode.Unauthorized))
                    {
                        // Only one credential refresh is tried: a second 401/403 returns null.
                        if (retryCount != 0)
                        {
                            return null;
                        }
                        retryCount++;
                        // After the refresh the loop retries at once, without any delay.
                        await GlobalRefresher.RefreshAsync(this);
                        LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmj(), url, ResourceStrings.fml());
                    }
                    else if (response != null && response.StatusCode == HttpStatusCode.BadRequest)
                    {
                        // REST error bodies are parsed as XML, and their code and message nodes
                        // are logged with fallbacks when missing. Other handler types log the raw
                        // body text. Either way the response itself is returned to the caller,
                        // which then owns it.
                        if (ApiHandlerType2 == WebApiHandlerType.Rest)
                        {
                            using (Stream stream = await response.Content?.ReadAsStreamAsync())
                            {
                                if (stream != null)
                                {
                                    XPathDocument document = new XPathDocument(stream);
                                    XPathNavigator navigator = document?.CreateNavigator();
                                    XPathNavigator codeNode = navigator?.SelectSingleNode(ResourceStrings.fmm(), DefaultNamespaces);
                                    string code = codeNode == null ? null : XPathExtensions.GetValueOrEmpty(codeNode);
                                    XPathNavigator messageNode = navigator?.SelectSingleNode(ResourceStrings.fmn(), DefaultNamespaces);
                                    string message = messageNode == null ? null : XPathExtensions.GetValueOrEmpty(messageNode);
                                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmj(), url, code ?? ResourceStrings.fmo(), message ?? ResourceStrings.fmp());
                                }
                            }
                        }
                        else
                        {
                            string text = await response.Content?.ReadAsStringAsync();
                            string errorText = text ?? string.Empty;
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmj(), url, string.IsNullOrWhiteSpace(errorText) ? ResourceStrings.fmp() : errorText);
                        }
                        return response;
                    }
                    else if (response != null && response.StatusCode == HttpStatusCode.NotFound)
                    {
                        // A 404 is returned directly, without retrying, so the caller can treat
                        // the item as missing.
                        return response;
                    }
                    else
                    {
                        // Any other status is retried without waiting. The delay still doubles, so
                        // a later throttle wait becomes longer.
                        retryCount++;
                        delay *= 2;
                    }
                }
                catch (WebException ex)
                {
                    HttpWebResponse webResponse = ex.Response as HttpWebResponse;
                    if (webResponse != null && (webResponse.StatusCode == (HttpStatusCode)429 || webResponse.StatusCode == HttpStatusCode.ServiceUnavailable))
                    {
                        LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmj(), webResponse.StatusCode.ToString(), ex.Message, ex.StackTrace);
                        Thread.Sleep(delay);
                        retryCount++;
                        delay *= 2;
                    }
                    else
                    {
                        LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmj(), ResourceStrings.ezz(), url, ex.Message);
                        if (ex.InnerException != null)
                        {
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmj(), ResourceStrings.fmq(), url, ex.InnerException.Message);
                        }
                    }
                    // After any WebException retryCount is set to 4, which ends the loop, so the
                    // method returns null.
                    retryCount = 4;
                }
                catch (TaskCanceledException ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmj(), ResourceStrings.fmr(), url, ex.Message);
                    // Setting the count to 3 leaves exactly one more attempt, because the loop
                    // runs only while retryCount is below 4.
                    retryCount = 3;
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmj(), url, ex.Message);
                    if (ex.InnerException != null)
                    {
                        LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmj(), ResourceStrings.fms(), url, ex.InnerException.Message);
                    }
                    // Any other exception ends the loop, and the method returns null.
                    retryCount = 4;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns null when no node matches, or when any step throws. That includes a null
        /// document from LoadXmlDocumentAsync, because CreateNavigator on null throws and the catch
        /// below handles it. Only the first matching node is used.
        /// </summary>
        internal async Task<SiteInfo> GetSiteInfoAsync(string itemName)
        {
            SiteInfo siteInfo = null;
            try
            {
                // The server time is read first and passed into SiteInfo together with the matched
                // node.
                DateTime serverTime = await GetServerTimeAsync();
                string encodedName = HttpUtility.UrlEncode(StringExtensions.FormatEscaped(itemName));
                XPathDocument document = await LoadXmlDocumentAsync(string.Format(ResourceStrings.fmh(), Options.BaseUrl, encodedName), default(CancellationToken));
                XPathNavigator navigator = document.CreateNavigator();
                XPathNodeIterator iterator = navigator.Select(ResourceStrings.ejz(), DefaultNamespaces);
                if (iterator.MoveNext())
                {
                    siteInfo = new SiteInfo(iterator.Current, serverTime);
                }
            }
            catch (Exception ex)
            {
                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmi(), ex.Message);
            }
            return siteInfo;
        }
    }
}
