/*
 * Extends the client with XML-based queries: each request URL is built from Options.fwf, the
 * response is loaded as an XPathDocument, and values are read with XPath using DefaultNamespaces.
 * GetServerTimeAsync reads one timestamp, and GetUserProfilesAsync pages through profile results,
 * passing each accepted one to a callback. ConnectAsync resolves the server, checks the
 * connection, builds a client over a ProgressMessageHandler, applies any cached token and mounts
 * it, then stores the result in the static sharedInstance. Failures are logged and swallowed
 * rather than thrown, and callers get default values or null. UserProfile, SiteInfo and
 * ServiceResponse are plain result holders filled from XPath nodes or by assignment.
 */
using System;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Handlers;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;

namespace App.Principals {

public partial class SharePointClient : ISoapRequestConfigurator, IDisposable {
/// <summary>
/// Any failure, including a missing node that makes SelectSingleNode return null, is logged, and
/// the method returns default(DateTime), which is DateTime.MinValue, so callers cannot tell an
/// error from a real value.
/// </summary>
public async Task<DateTime> GetServerTimeAsync() {
	try {
		XPathDocument document = await LoadXmlDocumentAsync(string.Format(ResourceStrings.eyb(), Options.fwf), default(CancellationToken));
		XPathNavigator navigator = document.CreateNavigator();
		return navigator.SelectSingleNode(ResourceStrings.fmf(), DefaultNamespaces).ValueAsDateTime;
		}
	catch (Exception error) {
		LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmg(), new string[]{error.Message});
		}
	return default(DateTime);
}
public async Task GetUserProfilesAsync(Action<UserProfile> onProfileFound) {
	// A null callback ends the method at once, before any request is sent.
	if (onProfileFound == null) {
		return;
		}
	int offset = 0;
	int pageSize = 50;
	// Both start at -1 so that if the first page fails, the loop condition totalCount > 0 is false
	// and paging stops after a single attempt.
	int totalCount = -1;
	int resultLimit = -1;
	try {
		do {
			string pageUrl = string.Format(ResourceStrings.flx(), Options.fwf.TrimEnd(new char[]{'/'}), offset, pageSize);
			try {
				XPathDocument pageDocument = await LoadXmlAsync(pageUrl, default(CancellationToken)).ConfigureAwait(false);
				XPathNavigator pageNavigator = pageDocument.CreateNavigator();
				XPathNodeIterator profileNodes = pageNavigator.Select(ResourceStrings.fly(), DefaultNamespaces);
				totalCount = pageNavigator.SelectSingleNode(ResourceStrings.flz(), DefaultNamespaces).ValueAsInt;
				resultLimit = pageNavigator.SelectSingleNode(ResourceStrings.fma(), DefaultNamespaces).ValueAsInt;
				// The offset grows by the count read from this page, not by pageSize. With a count
				// of 50 and a limit of 120, the offsets are 0, 50 and 100, and the loop stops once
				// the offset reaches 150.
				offset += totalCount;
				while (profileNodes.MoveNext()) {
					try {
						XPathNavigator profileNode = profileNodes.Current;
						string userName = XPathExtensions.GetValueOrEmpty(profileNode.SelectSingleNode(ResourceStrings.dzz(), DefaultNamespaces));
						string accountName = XPathExtensions.GetValueOrEmpty(profileNode.SelectSingleNode(ResourceStrings.eaa(), DefaultNamespaces));
						string sipAddress = XPathExtensions.GetValueOrEmpty(profileNode.SelectSingleNode(ResourceStrings.eab(), DefaultNamespaces));
						string userProfileId = XPathExtensions.GetValueOrEmpty(profileNode.SelectSingleNode(ResourceStrings.eac(), DefaultNamespaces));
						// Accounts whose name lacks the resource substring, in a case-insensitive
						// match, are logged and skipped without calling the callback.
						if (accountName.IndexOf(ResourceStrings.fmb(), StringComparison.InvariantCultureIgnoreCase) == -1) {
							LogHost.GetActiveLogWriter().WriteLine(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmc(), new string[]{ResourceStrings.fmd(), userName, accountName, sipAddress, userProfileId});
							continue;
							}
						onProfileFound(new UserProfile(userName, accountName, sipAddress, userProfileId));
						}
					catch (Exception itemError) {
						LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmc(), new string[]{ResourceStrings.fme(), Options.fwf, pageUrl, itemError.Message});
						}
					}
				}
			catch (Exception pageError) {
				// On a failed page the offset still moves by pageSize, and totalCount keeps its
				// earlier value. A later page can be skipped this way while paging goes on.
				offset += pageSize;
				LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmc(), new string[]{Options.fwf, pageUrl, pageError.Message});
				}
			}
		while (totalCount > 0 && offset < resultLimit);
		}
	catch (Exception fatalError) {
		LogHost.GetActiveLogWriter().WriteError(Guid.Empty, ResourceStrings.ћ(), ResourceStrings.fmc(), new string[]{Options.fwf, fatalError.Message});
		}
}
public static async Task<SharePointClient> ConnectAsync(string siteUrl, Pelvera.SharePoint.Core.SPAuthenticationMode authMode, HttpClientHandler handler) {
	// The URL is unescaped before it is normalized, and the normalized form is used for every
	// request.
	string normalizedUrl = UnescapeUrl(siteUrl);
	normalizedUrl = NormalizeUrl(normalizedUrl);
	AuthSession versionInfo = await ResolveServerInfoAsync(normalizedUrl);
	// A version string means the server is already known. Without one, the connection is tested
	// first, and an empty session is created if none came back.
	if (string.IsNullOrWhiteSpace(versionInfo?.Version)) {
		if (versionInfo == null) versionInfo = new AuthSession();
		bool isValid = await TestConnectionAsync(normalizedUrl, handler, versionInfo);
		if (!isValid) {
			return null;
			}
		}
	ProgressMessageHandler progressHandler = new ProgressMessageHandler(handler);
	SharePointClient client = new SharePointClient(new Uri(normalizedUrl), authMode, versionInfo, progressHandler);
	if (settingsCache != null && settingsCache.Count > 0) {
		// The cache is searched with the caller's original siteUrl rather than the normalized one.
		// With no match, FirstOrDefault gives null, so no token is set.
		string cookie = settingsCache.Where(pair => pair.Key == siteUrl).Select(pair => pair.Value).FirstOrDefault();
		client.pendingFormsToken = cookie;
		}
	// Only a client that mounts successfully becomes the static sharedInstance, and a failed one
	// is returned as null.
	bool authenticated = await client.MountDriveAsync();
	if (authenticated) {
		sharedInstance = client;
		return client;
		}
	return null;
}
}
public sealed class UserProfile {
/// <summary>
/// Uses the same four XPath selectors that GetUserProfilesAsync applies to each profile node, and
/// missing nodes become empty strings.
/// </summary>
public UserProfile(XPathNavigator navigator) {
UserName = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.dzz(), SharePointClient.DefaultNamespaces));
AccountName = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.eaa(), SharePointClient.DefaultNamespaces));
SipAddress = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.eab(), SharePointClient.DefaultNamespaces));
UserProfileId = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.eac(), SharePointClient.DefaultNamespaces));
}
public UserProfile(string userName, string accountName, string sipAddress, string userProfileId) {
UserName = userName;
AccountName = accountName;
SipAddress = sipAddress;
UserProfileId = userProfileId;
}
public string UserName {
get;
private set;
}
public string AccountName {
get;
private set;
}
public string SipAddress {
get;
private set;
}
public string UserProfileId {
get;
private set;
}
}
public sealed class SiteInfo {
/// <summary>
/// State is read from the XML as a string, and these constants give four string codes it can be
/// compared against.
/// </summary>
public const string StateCode0 = "0";
public const string StateCode1 = "1";
public const string StateCode2 = "2";
public const string StateCode3 = "3";
/// <summary>
/// Every text field defaults to empty when its node is absent, and the modified date comes from the
/// caller instead of the node.
/// </summary>
public SiteInfo(XPathNavigator navigator, DateTime modifiedDate) {
Url = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.dzu(), SharePointClient.DefaultNamespaces));
State = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.dzv(), SharePointClient.DefaultNamespaces));
ProfileID = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.dzw(), SharePointClient.DefaultNamespaces));
LoginName = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.dzx(), SharePointClient.DefaultNamespaces));
EmailID = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.dzb(), SharePointClient.DefaultNamespaces));
DisplayName = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.dzy(), SharePointClient.DefaultNamespaces));
ModifiedDate = modifiedDate;
}
public string Url {
get;
private set;
}
public string State {
get;
private set;
}
public string ProfileID {
get;
private set;
}
public string LoginName {
get;
private set;
}
public string EmailID {
get;
private set;
}
public string DisplayName {
get;
private set;
}
public DateTime ModifiedDate {
get;
private set;
}
}
/// <summary>
/// A mutable holder for a raw JSON body, an error text and two forms of the HTTP status, all set by
/// whoever builds the response.
/// </summary>
public class ServiceResponse {
public string JSON {
get;
set;
}
public string error {
get;
set;
}
public System.Net.HttpStatusCode statusCode {
get;
set;
}
public long httpCode {
get;
set;
}
public ServiceResponse() {
}
}
}
