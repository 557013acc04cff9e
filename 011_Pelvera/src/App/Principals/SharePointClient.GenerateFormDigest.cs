/*
 * Handles authentication and raw HTTP exchanges with the SharePoint site. AuthContextState stamps
 * an authorization header onto client-object-model requests. Form digests come from a queue of
 * cached digests or from a fresh POST to the site. Federated login swaps the shared httpClient for
 * a session that carries login cookies, and GetDataAsync fetches XML with retries.
 * GetContextInfoAsync and GetDataAsync use whichever httpClient instance is current, so a login
 * replaces it for all later calls. Most failures are logged and returned as an empty string, null
 * or false rather than thrown.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Http.Handlers;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core;
namespace App.Principals
{
	/// <summary>
	/// SharePoint client context is used to communicate with the SharePoint site.
	/// </summary>
	public partial class SharePointClient : ConnectorBase, IDisposable
	{
		/// <summary>
		/// Holds the header value that OnWebRequest writes; its handler signature matches the
		/// WebRequestEventArgs request event of the client object model.
		/// </summary>
		sealed class AuthContextState
		{
			public string AuthHeaderValue;

			/// <summary>
			/// Adds the authorization header to the outgoing web request.
			/// </summary>
			internal void OnWebRequest(object sender, WebRequestEventArgs e)
			{
				// The value is read on every request, so changing AuthHeaderValue affects the next
				// request. A null value leaves only the prefix in the header.
				e.WebRequestExecutor.RequestHeaders[ResourceStrings.HeaderName()] = ResourceStrings.HeaderPrefix() + AuthHeaderValue;
			}
		}

		/// <summary>
		/// Gets the form digest value.
		/// </summary>
		/// <returns>The form digest value.</returns>
		public async Task<string> GetFormDigestValueAsync()
		{
			string formDigestValue = string.Empty;
			CachedDigest queuedDigest = null;
			try
			{
				// Every dequeued digest is removed from the queue, so expired ones are dropped for
				// good and a valid one is handed out only once.
				while (pendingTokens.TryDequeue(out queuedDigest))
				{
					if (!queuedDigest.IsExpired)
					{
						formDigestValue = queuedDigest.FormDigestValue;
						return formDigestValue;
					}
				}
				// Reached only when the queue held no unexpired digest. GetContextInfoAsync
				// returns null on failure, which falls through to the empty result below.
				ContextInfo formDigestInfo = await GetContextInfoAsync().ConfigureAwait(false);
				if (formDigestInfo != null && !string.IsNullOrWhiteSpace(formDigestInfo.FormDigestValue))
				{
					formDigestValue = formDigestInfo.FormDigestValue;
					return formDigestValue;
				}
				formDigestInfo = null;
			}
			catch (Exception ex)
			{
				// Exceptions are logged, not thrown, so callers must treat an empty string as "no
				// digest available".
				LogHost.GetTraceManager().WriteError(Guid.Empty, ResourceStrings.DigestErrorTitle(), ResourceStrings.DigestErrorDetail(), new string[] { ex.Message });
			}
			formDigestValue = string.Empty;
			return formDigestValue;
		}

		/// <summary>
		/// Gets the context info of the site.
		/// </summary>
		/// <returns>The context info.</returns>
		public async Task<ContextInfo> GetContextInfoAsync()
		{
			ContextInfo digestInfo = null;
			try
			{
				string url = string.Format(ResourceStrings.SitePostFormat(), Options.SiteUrl.TrimEnd('/'));
				// The POST has an empty body; the URL alone selects the endpoint.
				using (HttpResponseMessage response = await httpClient.PostAsync(url, new StringContent(string.Empty)))
				{
					if (response.IsSuccessStatusCode)
					{
						using (Stream contentStream = await response.Content.ReadAsStreamAsync())
						{
							// The response XML is parsed into ContextInfo. A non-success status
							// only logs the reason phrase and leaves digestInfo null.
							digestInfo = new ContextInfo(new XPathDocument(contentStream));
						}
					}
					else
					{
						LogHost.GetTraceManager().WriteLine(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.RequestLogTitle(), new string[] { ResourceStrings.RequestLogDetail(), response.ReasonPhrase });
					}
				}
				url = null;
			}
			catch (Exception ex)
			{
				LogHost.GetTraceManager().WriteLine(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.RequestLogTitle(), new string[] { ex.Message });
			}
			return digestInfo;
		}

		/// <summary>
		/// Runs the search query and processes its results.
		/// </summary>
		public async Task ExecuteSearchAsync(StringBuilder buffer, ItemWriter writer, Func<SearchQueryBuilder2.SearchResultItem, Task<bool>> filter)
		{
			// The builder gets this client along with the caller's buffer and writer. Exceptions
			// from processing are not caught here and reach the caller.
			SearchQueryBuilder2 processor = new SearchQueryBuilder2(this, buffer, writer);
			await processor.ProcessResultsAsync(filter);
		}

		/// <summary>
		/// Signs in to the site through the federated login and replaces the HTTP client with one that carries the login cookies.
		/// </summary>
		internal async Task<bool> LoginFederatedAsync()
		{
			bool isLoggedIn = false;
			// Any other authentication mode returns false without touching the client.
			if (authMode == SPAuthenticationMode.Federated)
			{
				try
				{
					string baseAddress = BaseAddress.AbsoluteUri;

					CookieContainer cookieContainer = new CookieContainer();

					AuthCookieProvider authManager = new AuthCookieProvider(baseAddress, config.LoginPageUrl);

					CookieCollection federatedAuthCookies = await authManager.AcquireCookiesAsync();

					// The cookie header is cached by base address and kept as pendingFormsToken
					// before the null check, so both are set even when no cookies came back.
					settingsCache[baseAddress] = authManager.CookieHeader;
					pendingFormsToken = authManager.CookieHeader;
					// With no cookies the current client is kept, yet the method still reports
					// success below.
					if (federatedAuthCookies == null)
					{
						LogHost.GetTraceManager().WriteWarning(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.FederatedLoginWarningTitle(), new[] { ResourceStrings.NoCookiesMessage() });
						cookieContainer = null;
					}
					else
					{
						cookieContainer.Add(federatedAuthCookies);
						HttpSession tempHttpClient = httpClient;
						// The field is pointed at the new session first, because
						// ConfigureConnection and ApplyAuthHeaders act on httpClient. The old
						// session is disposed only after the replacement is configured.
						httpClient = new HttpSession(this, BaseAddress, new ProgressMessageHandler(new HttpClientHandler { CookieContainer = cookieContainer }));
						ConfigureConnection();
						ApplyAuthHeaders();
						if (tempHttpClient != null)
						{
							LogHost.GetTraceManager().WriteLine(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.FederatedLoginLogTitle(), new[] { ResourceStrings.DisposingClientMessage() });
							tempHttpClient.Dispose();
							tempHttpClient = null;
							LogHost.GetTraceManager().WriteLine(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.FederatedLoginLogTitle(), new[] { ResourceStrings.ClientDisposedMessage() });
						}
						tempHttpClient = null;
					}
					authManager = null;
					isLoggedIn = true;
					baseAddress = null;
					cookieContainer = null;
				}
				catch (Exception ex)
				{
					LogHost.GetTraceManager().WriteError(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.FederatedLoginLogTitle(), new[] { ex.Message });
				}
			}
			return isLoggedIn;
		}

		/// <summary>
		/// GETs the URL and parses the body as XML, returning null on failure. The cancellation
		/// token is only observed during the throttling wait, not passed to GetAsync.
		/// </summary>
		internal async Task<XPathDocument> GetDataAsync(String url, CancellationToken cancellationToken)
		{
			Int32 retryCount = 0;

			// Milliseconds to wait after a throttled response, doubled after each wait: 80 s, then
			// 160 s, 320 s and 640 s.
			Int32 retryTimeout = 80000;

			// At most four attempts; each retrying path increments retryCount.
			while (retryCount < 4)
			{
				try
				{
					using (HttpResponseMessage response = await httpClient.GetAsync(url))
					{
						if (response.IsSuccessStatusCode)
						{
							if (retryCount > 0)
							{
								LogHost.GetTraceManager().WriteLine(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.LoadXmlLogTitle(), new[] { url, response.StatusCode.ToString(), ResourceStrings.RetrySucceededMessage() });
							}
							using (Stream contentStream = await response.Content.ReadAsStreamAsync())
							{
								return new XPathDocument(contentStream);
							}
						}

						LogHost.GetTraceManager().WriteError(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.LoadXmlLogTitle(), new[] { url, response.StatusCode.ToString(), response.ReasonPhrase, response.RequestMessage.RequestUri.ToString() });
						// On 429 or 503 the shared throttleFlag is set atomically. WaitOne returns
						// true if cancellation is signalled during the wait, which breaks the loop
						// and yields null.
						if (response != null && (response.StatusCode == (HttpStatusCode)429 || response.StatusCode == HttpStatusCode.ServiceUnavailable))
						{
							Interlocked.Exchange(ref throttleFlag, 1);
							Boolean flag = true;
							flag = cancellationToken.WaitHandle.WaitOne(retryTimeout);
							if (flag) break;
							retryCount++;
							retryTimeout *= 2;
						}
						else if (response != null && (response.StatusCode == HttpStatusCode.Forbidden || response.StatusCode == HttpStatusCode.Unauthorized))
						{
							// Authorization failures trigger one refresh through GlobalRefresher
							// and a retry. A second 401 or 403 returns null. The refresh uses up
							// one attempt, but retryTimeout is not doubled.
							if (retryCount == 0)
							{
								retryCount++;
								await GlobalRefresher.RefreshAsync(this);
								LogHost.GetTraceManager().WriteLine(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.LoadXmlLogTitle(), new[] { url, ResourceStrings.ReauthenticatedMessage() });
							}
							else
							{
								return null;
							}
						}
						else if (response != null && response.StatusCode == HttpStatusCode.BadRequest)
						{
							// A bad request is never retried. For REST the XML error code and
							// message are read using DefaultNamespaces; otherwise the body is
							// logged as text.
							if (ApiHandlerType2 == WebApiHandlerType.Rest)
							{
								using (Stream contentStream = await response.Content?.ReadAsStreamAsync())
								{
									if (contentStream != null)
									{
										XPathDocument responseXml = new XPathDocument(contentStream);
										XPathNavigator responseNavigator = responseXml
										                                   ?.CreateNavigator();
										XPathNavigator errorCodeNode = responseNavigator?.SelectSingleNode(ResourceStrings.ErrorCodeXPath(), DefaultNamespaces);
										String errorCode = errorCodeNode == null ? null : XPathExtensions.GetValueOrEmpty(errorCodeNode);
										XPathNavigator errorMessageNode = responseNavigator?.SelectSingleNode(ResourceStrings.ErrorMessageXPath(), DefaultNamespaces);
										String errorMessage = errorMessageNode == null ? null : XPathExtensions.GetValueOrEmpty(errorMessageNode);
										LogHost.GetTraceManager().WriteError(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.LoadXmlLogTitle(), new[] { url, errorCode ?? ResourceStrings.UnknownErrorCode(), errorMessage ?? ResourceStrings.UnknownErrorMessage() });
										responseXml = null;
										responseNavigator = null;
										errorCode = null;
										errorMessage = null;
									}
								}
							}
							else
							{
								String jsonMessage = await response.Content?.ReadAsStringAsync();
								String errorText = jsonMessage ?? String.Empty;
								LogHost.GetTraceManager().WriteError(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.LoadXmlLogTitle(), new[] { url, String.IsNullOrWhiteSpace(errorText) ? ResourceStrings.UnknownErrorMessage() : errorText });
								errorText = null;
							}
							return null;
						}
						else if (response != null && response.StatusCode == HttpStatusCode.NotFound)
						{
							// A missing resource returns null at once, without retrying.
							return null;
						}
						else
						{
							// Other failure statuses retry immediately with no wait. retryTimeout
							// still doubles, which lengthens any later throttling wait.
							retryCount++;
							retryTimeout *= 2;
						}
					}
				}
				catch (WebException ex)
				{
					// Status codes are only available when the WebException carries an
					// HttpWebResponse. Both branches log, and the catch then returns null.
					HttpWebResponse errorResponse = ex.Response as HttpWebResponse;
					if (errorResponse != null && (errorResponse.StatusCode == (HttpStatusCode)429 || errorResponse.StatusCode == HttpStatusCode.ServiceUnavailable))
					{
						LogHost.GetTraceManager().WriteError(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.LoadXmlLogTitle(), new[] { errorResponse.StatusCode.ToString(), ex.Message });
						Thread.Sleep(retryTimeout);
						retryCount++;
						retryTimeout *= 2;
					}
					else
					{
						LogHost.GetTraceManager().WriteError(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.LoadXmlLogTitle(), new[] { ResourceStrings.WebExceptionLabel(), url, ex.Message });
						if (ex.InnerException != null)
						{
							Exception innerException = ex.InnerException;
							LogHost.GetTraceManager().WriteError(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.LoadXmlLogTitle(), new[] { ResourceStrings.InnerExceptionLabel(), url, innerException.Message });
							innerException = null;
						}
					}
					return null;
				}
				catch (TaskCanceledException ex)
				{
					LogHost.GetTraceManager().WriteError(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.LoadXmlLogTitle(), new[] { ResourceStrings.RequestCanceledLabel(), url, ex.Message });
					// Setting the count to 3 leaves exactly one more attempt (3 < 4), whatever the
					// count was before.
					retryCount = 3;
				}
				catch (Exception ex)
				{
					// Any other exception is logged with its inner message and ends the method
					// without retrying.
					LogHost.GetTraceManager().WriteError(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.LoadXmlLogTitle(), new[] { url, ex.Message });
					if (ex.InnerException != null)
					{
						Exception innerException = ex.InnerException;
						LogHost.GetTraceManager().WriteError(Guid.Empty, ResourceStrings.ComponentName(), ResourceStrings.LoadXmlLogTitle(), new[] { ResourceStrings.InnerErrorLabel(), url, innerException.Message });
						innerException = null;
					}
					return null;
				}
			}
			// Reached once four attempts are used or cancellation interrupts a throttling wait.
			return null;
		}
	}
}
