/*
 * Part of SharePointClient: a concurrent cache keyed by request id, factories for CSOM
 * ClientContext objects and raw HttpWebRequest objects, URL helpers, a probe that collects an
 * authentication cookie, and detection of the auth scheme and SharePoint version family. The
 * credentials and any CookieContainer on httpClient.clientHandler are copied into every context
 * and web request built here, so they all share one session. includeFormsAuthHeaders picks the
 * same header value in ApplyAuthHeaders and CreateWebRequest. GetAuthCookies chooses its
 * credential scheme from WindowsAuthType, whose values are the same set DetectAuthType returns.
 * The async members either hand a state object to Task.Run or delegate to backend.
 */
using Microsoft.Online.SharePoint.Client.Tenant;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using System;
using System.Collections;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Net.Http.Formatting;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using System.Reflection;
using System.ServiceModel;
using System.Web;
using System.Web.Services;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Pelvera.Windows;
using Microsoft.CSharp.RuntimeBinder;
using System.Linq;
using App.Helpers;


namespace App.Principals
{
	public partial class SharePointClient : ConnectorBase, IDisposable
	{
		public bool TryGetCachedValue(Guid requestId, out String value)
		{
			// A missing id returns false and leaves value null, since that is the default for a
			// string out parameter.
			return correlationMap.TryGetValue(requestId, out value);
		}
		public void CacheValue(Guid requestId, String value)
		{
			// AddOrUpdate stores value directly when the id is new; when the id already exists,
			// the replacement comes from CacheValueState.GetValue2 run against this state object,
			// which holds the new value.
			CacheValueState state = new CacheValueState();
			state.Value = value;
			correlationMap.AddOrUpdate(requestId, state.Value, new Func<Guid, string, string>(state.GetValue2));
		}

		public bool RemoveCachedValue(Guid requestId)
		{
			string removed = null;
			// Returns false when the id was never cached or has already been removed; the removed
			// string is discarded.
			return correlationMap.TryRemove(requestId, out removed);
		}
		public string AuthToken
		{
			get { return PendingContext.Result.Id; }
		}
		public string FormDigestValue2
		{
			get { return PendingContext.Result.FormDigestValue; }
		}
		public List<TermKey> Items
		{
			// lazyItems builds the list on first access, and later reads return the same instance.
			get { return lazyItems.Value; }
		}
		public Task<string> DownloadFileAsync(SharePointWeb web, string primaryValue, string secondaryValue)
		{
			// Captures the client, web and both values in a state object so that BuildResult can
			// run on the thread pool through Task.Run; an exception it throws surfaces through the
			// returned task.
			DownloadFileState state = new DownloadFileState();
			state.Owner = this;
			state.Context = web;
			state.PrimaryValue = primaryValue;
			state.SecondaryValue = secondaryValue;
			return Task.Run<string>(new Func<string>(state.BuildResult));
		}
		public Task<List<Pelvera.SharePoint.Core.TaxonomyDetails>> GetTaxonomyDetailsAsync(List<string> termIds)
		{
			// The caller's list is stored by reference in existingIds, so changing it before the
			// task finishes changes what CollectTaxonomyDetails sees.
			TaxonomyState state = new TaxonomyState();
			state.Owner = this;
			state.existingIds = termIds;
			return Task.Run<List<Pelvera.SharePoint.Core.TaxonomyDetails>>(new Func<List<Pelvera.SharePoint.Core.TaxonomyDetails>>(state.CollectTaxonomyDetails));
		}

		public static System.DateTime ParseTimestamp(object  value, System.Globalization.CultureInfo culture)
		{
			// value.ToString() throws on null before the try block, so null input is not handled
			// by either fallback.
			string text = value.ToString();
			System.DateTime result = System.DateTime.Now;
			try
			{
				// Reads fixed positions: year at 0-3, then month, day, hour, minute and second at
				// 5, 8, 11, 14 and 17. For example, "2021-03-04T05:06:07" gives 2021, 3, 4, 5, 6
				// and 7, whatever the separator characters are.
				int year = Convert.ToInt32(text.Substring(0, 4));
				int month = Convert.ToInt32(text.Substring(5, 2));
				int day = Convert.ToInt32(text.Substring(8, 2));
				int hour = Convert.ToInt32(text.Substring(11, 2));
				int minute = Convert.ToInt32(text.Substring(14, 2));
				int second = Convert.ToInt32(text.Substring(17, 2));
				result = new System.DateTime(year, month, day, hour, minute, second);
			}
			catch (Exception ex)
			{
				// A string too short, a non-numeric field or an out-of-range part lands here. It
				// is logged, and the whole text is then parsed with the given culture.
				Diagnostics2.LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.ebp(), new string[] { ex.Message });
				try
				{
					result = System.DateTime.Parse(text, culture);
				}
				catch (Exception parseException)
				{
					// If the culture parse also fails, the result is the current UTC time, so this
					// method never throws for a non-null value.
					result = System.DateTime.UtcNow;
					Diagnostics2.LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.ebq(), new string[] { parseException.Message });
				}
			}
			return result;
		}
		private void ApplyAuthHeaders()
		{
			// Uses the same header name and the same choice between the two values as
			// CreateWebRequest, so HttpClient calls and HttpWebRequest calls identify themselves
			// alike.
			httpClient.DefaultRequestHeaders.Add(ResourceStrings.ead(), includeFormsAuthHeaders ? ResourceStrings.eaf() : ResourceStrings.eae());
		}

		public void ConfigureConnection ()
		{
			// Setting ConnectionClose to false keeps the connection persistent for requests from
			// the shared HttpClient.
			httpClient.DefaultRequestHeaders.ConnectionClose = false;
			httpClient.DefaultRequestHeaders.Add(ResourceStrings.ebn(), ResourceStrings.ebo());
		}
		public static String GetSiteRoot(string  url)
		{
			string root;
			try
			{
				Uri uri = new Uri(url);
				root = uri.GetLeftPart(UriPartial.Authority);
			}
			catch (Exception ex)
			{
				Diagnostics2.LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.ebm(), new string[] { url, ex.Message });
				// An invalid or relative URL, or null, is logged and returned unchanged instead of
				// throwing.
				root = url;
			}
			return root;
		}

		private static String NormalizeUrl(string url)
		{
			// Cuts the URL at the first case-insensitive occurrence of the marker, then trims
			// every trailing slash; for example "a/b//" becomes "a/b".
			int index = url.IndexOf(ResourceStrings.ebl(), StringComparison.InvariantCultureIgnoreCase);
			if (index > -1)
				url = url.Substring(0, index);
			return url.TrimEnd('/');
		}
		private static bool TryGetParentUrl(string url, out string parentUrl)
		{
			// Uses the last occurrence of the separator. A match at position 7 or earlier is
			// rejected, and parentUrl is then set to an empty string.
			int index = url.LastIndexOf(ResourceStrings.eav());
			if (index > 7)
			{
				parentUrl = url.Substring(0, index);
				return true;
			}
			parentUrl = string.Empty;
			return false;
		}
		public Task<SharePointWeb> FetchWebAsync(string webUrl)
		{
                return backend.GetWebAsync(webUrl);
		}

		public ClientContext CreateClientContext()
		{
			// Targets Options.Url, the same URL that SiteUrl returns, and reuses the credentials
			// of the shared HTTP handler.
			ClientContext context = new ClientContext(Options.Url);
			context.Credentials = httpClient.clientHandler.Credentials;
			if (httpClient.clientHandler.CookieContainer != null)
				context.ExecutingWebRequest += (sender, args) => args.WebRequestExecutor.WebRequest.CookieContainer = httpClient.clientHandler.CookieContainer;
			return context;
		}
		public ClientContext CreateClientContext(string siteUrl)
		{
			// Same as the parameterless overload, but for an explicit site URL.
			ClientContext context = new ClientContext(siteUrl);
			context.Credentials = httpClient.clientHandler.Credentials;
			if (httpClient.clientHandler.CookieContainer != null)
				context.ExecutingWebRequest += (sender, args) => args.WebRequestExecutor.WebRequest.CookieContainer = httpClient.clientHandler.CookieContainer;
			return context;
		}

		public ClientContext CreateClientContext(string siteUrl, string authHeaderValue)
		{
			AuthContextState state = new AuthContextState();
			state.AuthHeaderValue = authHeaderValue;
			ClientContext context = new ClientContext(siteUrl);
			// Anonymous mode with form digest handling turned off means the context sends none of
			// the handler's credentials or cookies; the header value is handed to
			// AuthContextState, whose OnWebRequest runs on every request.
			context.AuthenticationMode = ClientAuthenticationMode.Anonymous;
			context.FormDigestHandlingEnabled = false;
			context.ExecutingWebRequest += new EventHandler<WebRequestEventArgs>(state.OnWebRequest);
			return context;
		}
		public HttpWebRequest CreateWebRequest(string siteUrl)
		{
			HttpWebRequest request = (HttpWebRequest)WebRequest.Create(siteUrl);
			request.ContentType = ResourceStrings.ebk();
			request.Credentials = httpClient.clientHandler.Credentials;
			// Each request opens its own connection. The timeout is 1,800,000 milliseconds, which
			// is 30 minutes.
			request.KeepAlive = false;
			request.Timeout = 1800000;
			// Must stay in step with ApplyAuthHeaders, which chooses between the same two header
			// values.
			if (includeFormsAuthHeaders)
				request.Headers.Add(ResourceStrings.ead(), ResourceStrings.eaf());
			else
				request.Headers.Add(ResourceStrings.ead(), ResourceStrings.eae());
			if (httpClient.clientHandler.CookieContainer != null)
				request.CookieContainer = httpClient.clientHandler.CookieContainer;
			return request;
		}
		public Task<bool> MountDriveAsync ()
		{
                return backend.MountAsync();
		}
		public static string EncodeSiteUrl(String url)
		{
			string specialCharacters = ResourceStrings.ebe();
			// The loop is 1-based, so index - 1 picks each character in turn. Every listed
			// character gets the escape prefix before URL encoding, which means the prefix itself
			// is encoded as well.
			for (int index = 1; index <= specialCharacters.Length; index++)
			{
				url = url.Replace(specialCharacters.Substring(index - 1, 1), ResourceStrings.ebf() + specialCharacters.Substring(index - 1, 1));
			}
			string encoded = HttpUtility.UrlEncode(url);
			// These two replacements run after HttpUtility.UrlEncode, so they act on the encoded
			// text, not on the raw URL.
			encoded = encoded.Replace(ResourceStrings.ebg(), ResourceStrings.ebh());
			encoded = encoded.Replace(ResourceStrings.ebi(), ResourceStrings.ebj());
			return encoded;
		}

		public bool UploadFile(String targetUrl, string fileName, bool overwrite, string metadata, Stream content)
		{
			// A new FormPostClient is built for each upload and bound to this client, and its
			// PostAndCheck result is returned as is.
			FormPostClient client = new FormPostClient(this);
			return client.PostAndCheck(targetUrl, fileName, overwrite, metadata, content);
		}

		private String ExtractFormValue(string text, string fieldName, bool withSeparator)
		{
			int endIndex = 0;
			int foundIndex = 0;
			int startIndex = 0;
			string key = null;
			if (withSeparator)
				key = fieldName + ResourceStrings.eax();
			else
				key = fieldName;
			// A key that is not found returns an empty string rather than null.
			foundIndex = text.IndexOf(key);
			if (-1 == foundIndex)
				return "";
			// Skips the field name plus one character; this does not depend on whether the
			// separator was appended to the key.
			startIndex = foundIndex + fieldName.Length + 1;
			endIndex = text.IndexOf(ResourceStrings.ebc(), foundIndex);
			if (foundIndex > 0)
				return ResourceStrings.ebd();
			return text.Substring(startIndex, endIndex - startIndex).Trim();
		}

		private Pelvera.SharePoint.Core.WindowsAuthenticationType DetectAuthType(string authenticateHeader)
		{
			Pelvera.SharePoint.Core.WindowsAuthenticationType authType = Pelvera.SharePoint.Core.WindowsAuthenticationType.Unknown;
			// A null or empty header gives Unknown. Matches are case-insensitive substring checks
			// tried in the order Negotiate, NTLM, Basic, Digest, so a header listing several
			// schemes maps to the first of them in that order.
			if (!string.IsNullOrEmpty(authenticateHeader))
			{
				if (authenticateHeader.IndexOf(ResourceStrings.ear(), StringComparison.InvariantCultureIgnoreCase) >= 0)
					authType = Pelvera.SharePoint.Core.WindowsAuthenticationType.Negotiate;
				else if (authenticateHeader.IndexOf(ResourceStrings.eai(), StringComparison.InvariantCultureIgnoreCase) >= 0)
					authType = Pelvera.SharePoint.Core.WindowsAuthenticationType.Ntlm;
				else if (authenticateHeader.IndexOf(ResourceStrings.eap(), StringComparison.InvariantCultureIgnoreCase) >= 0)
					authType = Pelvera.SharePoint.Core.WindowsAuthenticationType.Basic;
				else if (authenticateHeader.IndexOf(ResourceStrings.eaq(), StringComparison.InvariantCultureIgnoreCase) >= 0)
					authType = Pelvera.SharePoint.Core.WindowsAuthenticationType.Digest;
				else
					authType = Pelvera.SharePoint.Core.WindowsAuthenticationType.Unknown;
			}
			return authType;
		}
		
		private CookieContainer GetAuthCookies(string url, ICredentials credentials)
		{
			CookieContainer cookies = null;
			HttpWebRequest request = null;
			HttpWebResponse response = null;
			CredentialCache credentialCache = null;
			try
			{
				try
				{
					credentialCache = new CredentialCache();
					request = (HttpWebRequest)WebRequest.Create(url);
					// Keys on the WindowsAuthType property, not on the credentials passed in.
					// Every case except the default casts credentials to NetworkCredential; a
					// different type throws InvalidCastException, which the outer catch logs, and
					// the method then returns null.
					switch (WindowsAuthType)
					{
						case Pelvera.SharePoint.Core.WindowsAuthenticationType.Basic:
							credentialCache.Add(new Uri(url), ResourceStrings.eap(), (NetworkCredential)credentials);
							request.Credentials = credentialCache;
							request.PreAuthenticate = true;
							break;
						case Pelvera.SharePoint.Core.WindowsAuthenticationType.Digest:
							credentialCache.Add(new Uri(url), ResourceStrings.eaq(), (NetworkCredential)credentials);
							request.Credentials = credentialCache;
							request.PreAuthenticate = true;
							break;
						case Pelvera.SharePoint.Core.WindowsAuthenticationType.Ntlm:
							credentialCache.Add(new Uri(url), ResourceStrings.eai(), (NetworkCredential)credentials);
							request.Credentials = credentialCache;
							request.PreAuthenticate = false;
							// NTLM sends no credentials up front. It does allow authenticated
							// connection sharing, so the handshake is not repeated on every
							// connection.
							request.UnsafeAuthenticatedConnectionSharing = true;
							break;
						case Pelvera.SharePoint.Core.WindowsAuthenticationType.Negotiate:
							credentialCache.Add(new Uri(url), ResourceStrings.ear(), (NetworkCredential)credentials);
							request.Credentials = credentialCache;
							request.PreAuthenticate = true;
							request.UnsafeAuthenticatedConnectionSharing = true;
							break;
						default:
							// An unrecognised scheme passes the credentials through as given and
							// lets the framework negotiate.
							request.Credentials = credentials;
							Diagnostics2.LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.eas(), new string[] { ResourceStrings.eat() });
							break;
					}
					request.Method = ResourceStrings.eau();
					request.Timeout = 1800000;
					response = (HttpWebResponse)request.GetResponse();
					Uri siteUri = new Uri(url);
					Uri rootUri = new Uri(siteUri, ResourceStrings.eav());
					if (response.Headers[ResourceStrings.eaw()] != null)
					{
						string setCookie = response.Headers.Get(ResourceStrings.eaw());
						if (!string.IsNullOrEmpty(setCookie))
						{
							try
							{
								// Reads the cookie text up to the first separator and compares it,
								// unescaped, with the request URL plus a suffix. A cookie is
								// stored only when the two differ.
								string cookiePath = setCookie.Substring(0, setCookie.IndexOf(ResourceStrings.eax()));
								if (!string.Equals(string.Concat(url, ResourceStrings.eay()), UnescapeUrl(cookiePath), StringComparison.InvariantCultureIgnoreCase))
								{
									cookies = new CookieContainer();
									// Only the name=value pair before the first ';' is kept, so
									// attributes such as path or expiry are dropped. The cookie is
									// stored against the root URI built from the separator.
									setCookie = setCookie.Split(';')[0];
									cookies.SetCookies(rootUri, setCookie);
								}
							}
							catch (Exception cookieException)
							{
								Diagnostics2.LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.eas(), new string[] { cookieException.Message });
							}
							Diagnostics2.LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.eas(), new string[] { setCookie.Split('=')[0] });
						}
						else
						{
							Diagnostics2.LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.eas(), new string[] { ResourceStrings.eaz() });
						}
					}
				}
				catch (WebException webException)
				{
					// A 401 or 403 response can still carry the cookie, so it is stored here
					// without the comparison used on success.
					if (webException.Response != null)
					{
						try
						{
							response = (HttpWebResponse)webException.Response;
							if (response != null)
							{
								if (response.StatusCode == HttpStatusCode.Unauthorized || response.StatusCode == HttpStatusCode.Forbidden)
								{
									Uri siteUri = new Uri(url);
									Uri rootUri = new Uri(siteUri, ResourceStrings.eav());
									if (response.Headers[ResourceStrings.eaw()] != null)
									{
										string setCookie = response.Headers.Get(ResourceStrings.eaw());
										if (!string.IsNullOrEmpty(setCookie))
										{
											try
											{
												cookies = new CookieContainer();
												setCookie = setCookie.Split(';')[0];
												cookies.SetCookies(rootUri, setCookie);
											}
											catch (Exception cookieException)
											{
												Diagnostics2.LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.eas(), new string[] { cookieException.Message });
											}
											Diagnostics2.LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.eas(), new string[] { setCookie.Split('=')[0] });
										}
										else
										{
											Diagnostics2.LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.eas(), new string[] { ResourceStrings.eaz() });
										}
									}
								}
							}
						}
						catch (Exception readException)
						{
							Diagnostics2.LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.eas(), new string[] { ResourceStrings.eba(), readException.Message });
						}
					}
					else
					{
						// A WebException with no response, such as a DNS or connection failure, is
						// only logged, and the method returns null.
						Diagnostics2.LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.eas(), new string[] { ResourceStrings.ebb(), webException.Message });
					}
				}
				catch (Exception ex)
				{
					Diagnostics2.LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.eas(), new string[] { ex.Message });
				}
			}
			finally
			{
				if (response != null)
				{
					// Closing in finally releases the connection on every path, including the 401
					// and 403 responses taken from the exception.
					response.Close();
					response = null;
				}
			}
			return cookies;
		}

		private Pelvera.SharePoint.Core.SPVersionFamily DetectVersionFamily()
		{
			string version = config.Version;
			if (string.IsNullOrWhiteSpace(version))
			{
				// With no version recorded, an NTLM scheme together with a SOAP handler is treated
				// as 2010, and anything else as 2003.
				if (string.Equals(config.WWWAuthenticate, ResourceStrings.eai(), StringComparison.InvariantCultureIgnoreCase) && config.ApiHandlerType == Pelvera.SharePoint.Core.WebApiHandlerType.Soap)
					return Pelvera.SharePoint.Core.SPVersionFamily.SharePoint2010;
				return Pelvera.SharePoint.Core.SPVersionFamily.SharePoint2003;
			}
			// Prefixes are tested in this order, and the first match wins.
			if (version.StartsWith(ResourceStrings.eaj()))
				return Pelvera.SharePoint.Core.SPVersionFamily.SharePointOnline;
			if (version.StartsWith(ResourceStrings.eak()))
			{
				int build = 0;
				string[] parts = version.Split('.');
				// Reads the fourth dot-separated part as a build number: a build above 6000, for
				// example 7000, gives Online, while 5000 or a part that cannot be parsed gives
				// 2016.
				if (int.TryParse(parts[3], out build) && build > 6000)
					return Pelvera.SharePoint.Core.SPVersionFamily.SharePointOnline;
				return Pelvera.SharePoint.Core.SPVersionFamily.SharePoint2016;
			}
			if (version.StartsWith(ResourceStrings.eal()))
				return Pelvera.SharePoint.Core.SPVersionFamily.SharePoint2013;
			if (version.StartsWith(ResourceStrings.eam()))
				return Pelvera.SharePoint.Core.SPVersionFamily.SharePoint2010;
			if (version.StartsWith(ResourceStrings.ean()))
				return Pelvera.SharePoint.Core.SPVersionFamily.SharePoint2007;
			if (version.StartsWith(ResourceStrings.eao()) || version.StartsWith(ResourceStrings.ґ()))
				return Pelvera.SharePoint.Core.SPVersionFamily.SharePoint2003;
			// A version that matches none of the prefixes falls back to Online.
			return Pelvera.SharePoint.Core.SPVersionFamily.SharePointOnline;
		}

		public static CookieCollection ExtractCookies(CookieContainer container) {
			CookieCollection result = new CookieCollection();
			// Uses reflection to read a non-public Hashtable from the container. Each of its
			// values holds a non-public SortedList whose entries are CookieCollections, and these
			// are flattened into one collection.
			Hashtable domainTable = (Hashtable)container.GetType().GetField(ResourceStrings.eag(), BindingFlags.Instance | BindingFlags.NonPublic).GetValue(container);
			foreach (DictionaryEntry domainEntry in domainTable)
			{
				SortedList pathList = (SortedList)domainEntry.Value.GetType().GetField(ResourceStrings.eah(), BindingFlags.Instance | BindingFlags.NonPublic).GetValue(domainEntry.Value);
				foreach (object pathEntry in pathList)
				{
					CookieCollection pathCookies = (CookieCollection)((DictionaryEntry)pathEntry).Value;
					foreach (Cookie cookie in pathCookies)
					{
						result.Add(cookie);
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Static, so every SharePointClient instance shares one parent form.
		/// </summary>
		public static System.Windows.Forms.Form ParentWindow { get; set; }

		public string SiteUrl
		{
			get { return Options.Url; }
		}
	}
}
