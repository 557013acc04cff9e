/*
 * Gets SharePoint sign-in cookies by showing the login page in an embedded browser, then reading
 * the cookies that the WinInet cookie store holds for the site. It also models a site's version,
 * form digest and auth headers, and posts SOAP forms whose replies are scanned for member fields.
 * AcquireCookiesAsync picks a WPF or Windows Forms login window. Each window's Navigated handler
 * calls ParseCookies, which reads through WinInetCookieStore, caches the header string and closes
 * the window once cookies exist. FormPostClient runs PostForm, then ExtractValue and
 * ParseHtmlFields, against its owning SharePointClient's request factory and version.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http.Headers;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using System.Windows.Forms;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    public partial class SharePointClient : ConnectorBase, IDisposable
    {
        /// <summary>
        /// Acquires authentication cookies through an interactive login window.
        /// </summary>
        private sealed partial class AuthCookieProvider
        {
            /// <summary>
            /// Shows the login page in a Windows Forms browser window.
            /// </summary>
            private void ShowWinFormsLogin()
            {
                // Any failure while building or showing the dialog is only logged, so authCookies
                // keeps whatever value it had and the caller gets that back.
                try
                {
                    Form _loginForm = new Form();
                    WebBrowser _loginBrowser = new WebBrowser();
                    Uri _loginUri = new Uri(loginUrl);

                    // Each completed navigation on the login host re-reads the cookie store; the
                    // form closes as soon as a read yields cookies, ending the ShowDialog call
                    // below.
                    _loginBrowser.Navigated += (sender, e) =>
                    {
                        // Pages on other hosts, such as an external identity provider, are skipped
                        // because ParseCookies always queries loginUrl's host, not the page just
                        // shown.
                        if (string.Equals(e.Url.Host, _loginUri.Host, StringComparison.InvariantCultureIgnoreCase))
                            authCookies = ParseCookies(loginUrl);

                        if (authCookies != null)
                            _loginForm.Close();
                    };
                    // Once cookies exist, popup windows are cancelled so nothing opens while the
                    // form closes.
                    _loginBrowser.NewWindow += (sender, e) =>
                    {
                        if (authCookies != null)
                            e.Cancel = true;
                    };
                    _loginBrowser.ScriptErrorsSuppressed = false;
                    _loginBrowser.Dock = DockStyle.Fill;

                    _loginForm.ShowIcon = false;
                    _loginForm.MinimizeBox = false;
                    _loginForm.MaximizeBox = false;
                    // Layout is suspended while the browser control is added and sized, then
                    // resumed once before the dialog shows.
                    _loginForm.SuspendLayout();
                    // Navigation starts only on Load, so the Navigated handler is attached before
                    // the first page arrives.
                    _loginForm.Load += (sender, e) => _loginBrowser.Navigate(loginUrl);
                    _loginForm.Width = 700;
                    _loginForm.Height = 500;
                    _loginForm.Text = siteUrl;
                    _loginForm.Controls.Add(_loginBrowser);
                    _loginForm.ResumeLayout(false);
                    // ShowDialog blocks the calling UI thread until the form is closed by the
                    // handler or by the user.
                    _loginForm.ShowDialog();

                    // The browser and form are disposed only after a normal close; if an exception
                    // escapes earlier, they are left to the finalizer.
                    _loginBrowser.Dispose();
                    _loginBrowser = null;
                    _loginForm.Dispose();
                    _loginForm = null;
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.VersionDiscoveryCategory(), ResourceStrings.LoginDialogFailed(), ex.Message);
                }
            }

            /// <summary>
            /// Shows the login window and returns the cookies collected after login.
            /// </summary>
            /// <returns></returns>
            internal async Task<CookieCollection> AcquireCookiesAsync()
            {
                // An empty login URL is rejected before any window is created, because both login
                // paths build a Uri from it.
                if (string.IsNullOrEmpty(loginUrl))
                    throw new ApplicationException(ResourceStrings.MissingLoginUrl());

                // With no WPF Application running, the Windows Forms dialog is marshalled
                // synchronously onto ParentWindow's thread; otherwise the WPF dialog runs through
                // the WPF dispatcher and is awaited.
                if (System.Windows.Application.Current == null)
                    ParentWindow.Invoke(new Action(ShowWinFormsLogin));
                else
                    await System.Windows.Application.Current.Dispatcher.InvokeAsync(new Action(ShowWpfLogin));

                // This is null if the user closed the window before an auth cookie appeared, or if
                // every read failed.
                return authCookies;
            }

            /// <summary>
            /// Reads the browser cookies stored for the given url.
            /// </summary>
            /// <param name="url"></param>
            /// <returns></returns>
            public CookieCollection ParseCookies(string url)
            {
                // A blank URL is logged and returns null, with no attempt to read the cookie
                // store.
                if (string.IsNullOrWhiteSpace(url))
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.CookieCategory(), ResourceStrings.CookieMessage(), ResourceStrings.EmptyUrlMessage());
                    return null;
                }

                try
                {
                    Uri _siteUri = new Uri(url);
                    // The cookie URI is resolved relative to the site URI, so the path from
                    // ResourceStrings.CookiePath() decides which cookies WinInet returns.
                    Uri _cookieUri = new Uri(_siteUri, ResourceStrings.CookiePath());
                    // The result is one header-style string with every cookie WinInet holds for
                    // that URI, or null or empty when there are none.
                    string _cookies = WinInetCookieStore.GetCookie(_cookieUri.ToString());

                    if (string.IsNullOrEmpty(_cookies))
                    {
                        LogHost.Run(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.CookieCategory(), ResourceStrings.CookieMessage(), ResourceStrings.NoCookiesFound()));
                    }
                    else
                    {
                        string[] _cookieParts = _cookies.Split(';');

                        // Cookies are accepted only if at least one ';'-separated part, after
                        // trimming, starts with the auth cookie prefix; otherwise the login is
                        // treated as not yet finished and null is returned.
                        if (string.IsNullOrEmpty(_cookieParts.FirstOrDefault(arg => arg.Trim().StartsWith(ResourceStrings.AuthCookiePrefix()))))
                        {
                            LogHost.Run(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.CookieCategory(), ResourceStrings.CookieMessage(), ResourceStrings.AuthCookieMissing()));
                        }
                        else
                        {
                            // Two configured substrings are removed before the string is cached
                            // and parsed, so CookieHeader and the returned collection both reflect
                            // the stripped text.
                            _cookies = _cookies.Replace(ResourceStrings.FirstStrippedText(), ResourceStrings.EmptyText()).Replace(ResourceStrings.SecondStrippedText(), ResourceStrings.EmptyText());
                            // The cached header is replaced only on success; failed reads leave
                            // the previous value in place.
                            cachedValue = _cookies;

                            CookieContainer _container = new CookieContainer();
                            // SetCookies parses the string against the cookie URI and can throw on
                            // malformed input, which the catch below turns into a logged null
                            // result.
                            _container.SetCookies(_cookieUri, _cookies);
                            return _container.GetCookies(_cookieUri);
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.CookieCategory(), ResourceStrings.CookieMessage(), url, ex.Message);
                }

                return null;
            }

            /// <summary>
            /// Cookie header value collected at the last successful login.
            /// </summary>
            public string CookieHeader
            {
                // Returns the header string stored by the last ParseCookies call that found an
                // auth cookie, or the field's initial value if none has.
                get { return cachedValue; }
            }

            /// <summary>
            /// Shows the login page in a WPF browser window.
            /// </summary>
            private void ShowWpfLogin()
            {
                try
                {
                    System.Windows.Window _loginWindow = new System.Windows.Window();
                    _loginWindow.Width = 700d;
                    _loginWindow.Height = 500d;
                    _loginWindow.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterScreen;
                    _loginWindow.Title = siteUrl;
                    _loginWindow.WindowState = System.Windows.WindowState.Normal;

                    // Parsing loginUrl up front means a malformed URL throws here and is logged by
                    // the catch, before any window is shown.
                    Uri _loginUri = new Uri(loginUrl);
                    System.Windows.Controls.WebBrowser _wpfBrowser = new System.Windows.Controls.WebBrowser();

                    // Same rule as the Windows Forms path: only navigations on the login host
                    // trigger a cookie read, and the window closes once cookies are found.
                    _wpfBrowser.Navigated += (sender, e) =>
                    {
                        if (string.Equals(e.Uri.Host, _loginUri.Host, StringComparison.InvariantCultureIgnoreCase))
                            authCookies = ParseCookies(loginUrl);

                        if (authCookies != null)
                            _loginWindow.Close();
                    };
                    // After cookies are found, every further navigation is cancelled, so the page
                    // cannot move on while the window closes.
                    _wpfBrowser.Navigating += (sender, e) =>
                    {
                        if (authCookies != null)
                            e.Cancel = true;
                    };
                    // Navigation waits for Loaded so the handlers are in place before the first
                    // page loads.
                    _loginWindow.Loaded += (sender, e) => _wpfBrowser.Navigate(loginUrl);

                    System.Windows.Controls.DockPanel _panel = new System.Windows.Controls.DockPanel();
                    _panel.Children.Add(_wpfBrowser);
                    _loginWindow.Content = _panel;
                    // ShowDialog blocks on the dispatcher thread until the window closes.
                    _loginWindow.ShowDialog();

                    // The WPF browser is disposed after the modal loop returns; the window itself
                    // is left to the framework.
                    _wpfBrowser.Dispose();
                    _wpfBrowser = null;
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.CookieCategory(), ResourceStrings.CookieMessage(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Thin P/Invoke wrapper over wininet.dll, reading the process's cookie store and resetting
        /// its browser session.
        /// </summary>
        private sealed class WinInetCookieStore
        {
            /// <summary>
            /// Despite its name, this value is passed as the dwFlags argument of each
            /// InternetGetCookieEx call, not as a buffer length.
            /// </summary>
            private const int cookieBufferSize = 8192;
            /// <summary>
            /// Option code handed to InternetSetOption by EndBrowserSession.
            /// </summary>
            private const int endBrowserSessionOption = 42;

            [DllImport("wininet.dll", SetLastError = true)]
            static extern bool InternetGetCookieEx(string url, string cookieName, StringBuilder cookieData, ref int size, Int32 dwFlags, IntPtr lpReserved);

            [DllImport("wininet.dll", SetLastError = true)]
            static extern bool InternetSetOption(IntPtr hInternet, int dwOption, IntPtr lpBuffer, int dwBufferLength);

            /// <summary>
            /// Returns the cookie string for the URL, or null when WinInet reports failure on the
            /// retry or gives a negative size.
            /// </summary>
            internal static string GetCookie(string url)
            {
                // Starts with a 512-character buffer; InternetGetCookieEx writes the needed size
                // into datasize when that is too small, which drives the retry below.
                int datasize = 512;
                StringBuilder cookieData = new StringBuilder(datasize);

                if (!InternetGetCookieEx(url, null, cookieData, ref datasize, cookieBufferSize, IntPtr.Zero))
                {
                    // A negative size cannot size a StringBuilder, so it ends the lookup with
                    // null.
                    if (datasize < 0)
                        return null;

                    // The second call uses a buffer created with exactly the size reported by the
                    // first call.
                    cookieData = new StringBuilder(datasize);

                    if (!InternetGetCookieEx(url, null, cookieData, ref datasize, cookieBufferSize, IntPtr.Zero))
                        return null;
                }

                return cookieData.ToString();
            }

            /// <summary>
            /// Returns true only when InternetSetOption succeeds; P/Invoke failures such as a
            /// missing DLL are logged and reported as false.
            /// </summary>
            internal static bool EndBrowserSession()
            {
                bool changed = true;

                try
                {
                    // A zero handle applies the option to the whole process, not to a single
                    // connection.
                    changed = InternetSetOption(IntPtr.Zero, endBrowserSessionOption, IntPtr.Zero, 0);
                }
                catch (Exception ex)
                {
                    changed = false;
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.BrowserSessionCategory(), ResourceStrings.EndSessionFailed(), ex.Message);
                }

                return changed;
            }
        }

        /// <summary>
        /// Provides information about connected SharePoint Site
        /// </summary>
        public sealed class ContextInfo
        {
            /// <summary>
            /// Library Version
            /// </summary>
            public string LibraryVersion { get; private set; }

            /// <summary>
            /// Form Digest Value
            /// </summary>
            public string FormDigestValue { get; private set; }

            /// <summary>
            /// Construcor
            /// </summary>
            /// <param name="document"></param>
            internal ContextInfo(XPathDocument document)
            {
                // Both values are looked up with the outer class's DefaultNamespaces, so the XPath
                // expressions must use those prefixes.
                var _navigator = document.CreateNavigator();
                var _versionNode = XPathExtensions.GetValueOrEmpty(_navigator.SelectSingleNode(ResourceStrings.LibraryVersionXPath(), DefaultNamespaces));

                // A blank or missing version node becomes the configured unknown-version text, so
                // LibraryVersion is never left null or empty.
                if (string.IsNullOrWhiteSpace(_versionNode))
                    this.LibraryVersion = ResourceStrings.UnknownVersion();
                else
                    this.LibraryVersion = _versionNode;

                // No fallback is applied here: if the node is missing, FormDigestValue holds
                // whatever GetValueOrEmpty returns for it.
                this.FormDigestValue = XPathExtensions.GetValueOrEmpty(_navigator.SelectSingleNode(ResourceStrings.FormDigestXPath(), DefaultNamespaces));
            }
        }

        /// <summary>
        /// Cached information about SharePoint Site
        /// </summary>
        internal sealed class CachedDigest
        {
            /// <summary>
            /// Taken once when the instance is built; expiry is measured from construction, not
            /// from first use.
            /// </summary>
            private readonly DateTime createdUtc = DateTime.UtcNow;

            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="formDigestValue"></param>
            internal CachedDigest(string formDigestValue)
            {
                this.FormDigestValue = formDigestValue;
            }

            /// <summary>
            /// Form Digest Value
            /// </summary>
            internal string FormDigestValue { get; private set; }

            /// <summary>
            /// Indicates whether the cached information is expired.
            /// </summary>
            internal bool IsExpired
            {
                // Expires 1500 seconds (25 minutes) after creation: at 1499 seconds this is false,
                // at 1500 it is true.
                get { return DateTime.UtcNow.Subtract(createdUtc).TotalSeconds >= 1500; }
            }
        }

        /// <summary>
        /// Contains information about authentication type, SharePoint Version and API handler(SOAP/REST) used for communicating with web resource.
        /// </summary>
        public sealed class AuthSession
        {
            /// <summary>
            /// Login Page URL for Forms authentication
            /// </summary>
            public string LoginPageUrl { get; private set; }

            /// <summary>
            /// Server version
            /// </summary>
            public string Version { get; internal set; }

            /// <summary>
            /// web API handling SOAP or REST
            /// </summary>
            public WebApiHandlerType ApiHandlerType { get; private set; }

            /// <summary>
            /// Indicates whether to include SPFormsAuthorization headers in UploadFile, DownloadFile, RenameFile overloads that has OverwriteExisting parameter.
            /// </summary>
            public bool IncludeFormsAuthHeaders { get; set; }

            /// <summary>
            /// WWW Authenticate
            /// </summary>
            public string WWWAuthenticate { get; private set; }

            /// <summary>
            /// Constructor
            /// </summary>
            internal AuthSession() { }

            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="responseHeaders"></param>
            internal AuthSession(HttpResponseHeaders responseHeaders)
            {
                // FirstOrDefault on header pairs yields a default pair with a null Value when the
                // header is missing, which is why each lookup below checks Value for null.
                var _loginPageUrl = responseHeaders.FirstOrDefault(arg => arg.Key.Equals(ResourceStrings.LoginPageHeader(), StringComparison.InvariantCultureIgnoreCase));

                // Only the first value is kept if the header repeats.
                if (_loginPageUrl.Value != null)
                    this.LoginPageUrl = _loginPageUrl.Value.FirstOrDefault();

                var _sharepointVersion = responseHeaders.FirstOrDefault(arg => arg.Key.Equals(ResourceStrings.VersionHeader(), StringComparison.InvariantCultureIgnoreCase));

                // When the version header is absent, ParseVersion is not called, so Version stays
                // null and ApiHandlerType keeps the enum's default value instead of the explicit
                // Soap fallback.
                if (_sharepointVersion.Value != null)
                    this.ParseVersion(_sharepointVersion.Value.FirstOrDefault());

                var _wwwAuthenticate = responseHeaders.FirstOrDefault(arg => arg.Key.Equals(ResourceStrings.AuthenticateHeader(), StringComparison.InvariantCultureIgnoreCase));

                // All values of the authenticate header are joined with the configured separator
                // into one string.
                if (_wwwAuthenticate.Value != null)
                    this.WWWAuthenticate = string.Join(ResourceStrings.EmptyText(), _wwwAuthenticate.Value);
            }

            /// <summary>
            /// Sets Version and API handler type depending on the value passed.
            /// </summary>
            /// <param name="digestValue">server version value</param>
            internal void ParseVersion(string digestValue)
            {
                // A missing or blank version falls back to SOAP with an empty Version and logs a
                // warning.
                if (string.IsNullOrWhiteSpace(digestValue))
                {
                    this.Version = string.Empty;
                    this.ApiHandlerType = WebApiHandlerType.Soap;

                    LogHost.GetLogger().WriteWarning(Guid.Empty, ResourceStrings.VersionDiscoveryCategory(), ResourceStrings.NoVersionInformation(), ResourceStrings.VersionHeaderNotFound());
                }
                else
                {
                    LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.VersionDiscoveryCategory(), ResourceStrings.DiscoveringVersion(), digestValue);

                    // Text from the configured suffix onward is dropped before the version is
                    // split; when the suffix is absent the whole string is used.
                    var _indexOf = digestValue.IndexOf(ResourceStrings.VersionSuffix());

                    string[] _versionComponents = _indexOf >= 0 ? digestValue.Substring(0, _indexOf).Split('.') : digestValue.Split('.');
                    int _majorVersion = 0;

                    // Only a numeric major part above 14 selects REST: "15" or "16" gives Rest,
                    // while "14" or a non-numeric part such as "abc" gives Soap.
                    if (int.TryParse(_versionComponents[0], out _majorVersion) && _majorVersion > 14)
                        this.ApiHandlerType = WebApiHandlerType.Rest;
                    else
                        this.ApiHandlerType = WebApiHandlerType.Soap;

                    // The stored Version is the parts joined again with the configured dot, so any
                    // text after the suffix is absent from it.
                    this.Version = string.Join(ResourceStrings.Dot(), _versionComponents);
                }
            }
        }

        /// <summary>
        /// Sends SOAP form requests to the SharePoint Site.
        /// </summary>
        private sealed partial class FormPostClient
        {
            /// <summary>
            /// Contains the value accesible to functions in class
            /// </summary>
            private SharePointClient owner;

            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="api"></param>
            internal FormPostClient(SharePointClient api)
            {
                // The owner supplies the client version, server version, version family and the
                // web-request factory used below.
                this.owner = api;
            }

            /// <summary>
            /// Requests the member node and checks whether it has an id.
            /// </summary>
            /// <returns></returns>
            internal bool PostAndCheck(string soapUrl, string member, bool resultsOnly, string lcid, Stream responseStream)
            {
                // Returns whether the reply's member fields include an id entry; an exception
                // anywhere in this method is logged and returns true.
                bool _result;

                try
                {
                    StringBuilder _strBuilder = new StringBuilder();
                    string _memberNode = string.Empty;

                    // The member name is path-encoded before it goes into the query format.
                    _strBuilder.AppendFormat(ResourceStrings.MemberQueryFormat(), UrlHelpers.EncodeUrlPath(member));
                    // The language part stays empty for the default LCID; any other LCID is
                    // appended after the configured prefix.
                    _strBuilder.AppendFormat(ResourceStrings.MemberViewFormat(), ResourceStrings.MemberViewOptions(), lcid == ResourceStrings.DefaultLcid() ? string.Empty : ResourceStrings.LcidPrefix() + lcid);

                    // Only the head of the reply that PostForm returns through memberNode is
                    // parsed; the method's return value is not used here.
                    var _xmlResponse = PostForm(soapUrl, ResourceStrings.MemberAction(), _strBuilder.ToString(), resultsOnly, responseStream, ref _memberNode);

                    var _dictionary = ParseHtmlFields(_memberNode);
                    _result = _dictionary.ContainsKey(ResourceStrings.IdKey());
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.EnsureUserGroupCategory(), ResourceStrings.MemberNodeFailed(), ex.Message);
                    _result = true;
                }

                return _result;
            }

            /// <summary>
            /// Gets Member node property.
            /// </summary>
            /// <param name="memberNode"></param>
            /// <returns></returns>
            private Dictionary<string, string> ParseHtmlFields(string memberNode)
            {
                // Scans a line-based text block after the id marker and collects name/value pairs;
                // a failure in the setup steps returns an empty dictionary, and a failure inside
                // one pair skips that pair.
                string _columnNode, _columnValue, _xmlItem;
                int _index;
                string _firstChar;
                Dictionary<string, string> _dictionary;

                try
                {
                    _columnNode = ResourceStrings.IdFieldMarker();
                    _columnValue = string.Empty;
                    _xmlItem = string.Empty;
                    _index = 0;
                    _firstChar = string.Empty;
                    _dictionary = new Dictionary<string, string>();

                    // With no id marker in the text, the result is an empty dictionary.
                    _index = memberNode.IndexOf(_columnNode);

                    if (_index == -1) return _dictionary;

                    // The line break used for scanning is the platform newline if it occurs in the
                    // text, otherwise the configured newline text.
                    var _newLine = Environment.NewLine;

                    if (memberNode.IndexOf(_newLine) == -1)
                        _newLine = ResourceStrings.NewLineText();

                    // Everything up to and including the marker is discarded.
                    memberNode = memberNode.Substring(_index + _columnNode.Length);

                    // A text with no line that begins with the configured less-than text has no
                    // fields and yields an empty dictionary.
                    if (memberNode.IndexOf(_newLine + ResourceStrings.LessThan()) == -1) return _dictionary;

                    // The block is cut to start one character before the first line-break plus
                    // less-than sequence.
                    memberNode = memberNode.Substring(memberNode.IndexOf(_newLine + ResourceStrings.LessThan()) - 1);
                    // Dropping that extra character makes the block begin at the line break, and
                    // it ends just before the last line break followed by the greater-than text.
                    memberNode = memberNode.Substring(1, memberNode.LastIndexOf(_newLine + ResourceStrings.GreaterThan()) - 1);

                    // Each pass reads one name line and one value line and advances memberNode, so
                    // the loop ends when the text is used up or no further name line is found.
                    while (memberNode != String.Empty)
                    {
                        try
                        {
                            // The search starts past the leading line break so it finds the next
                            // line, not the current one.
                            _index = memberNode.IndexOf(_newLine + ResourceStrings.LessThan(), _newLine.Length);

                            if (-1 == _index) break;

                            // The name lies between the current line break plus four characters
                            // and the next line start, then is HTML-decoded.
                            _columnNode = memberNode.Substring(_newLine.Length + 4, (_index) - (_newLine.Length + 4));
                            _columnNode = HttpUtility.HtmlDecode(_columnNode);
                            // memberNode now starts at the value line, without its leading line
                            // break.
                            memberNode = memberNode.Substring(_index + _newLine.Length);
                            _index = memberNode.IndexOf(_newLine + ResourceStrings.LessThan());

                            // With no later less-than line, this is the last value: it runs to the
                            // closing greater-than line if one exists, otherwise to the end of the
                            // text.
                            if (-1 == _index)
                            {
                                _index = memberNode.IndexOf(_newLine + ResourceStrings.GreaterThan());

                                if (-1 == _index)
                                {
                                    // At the end of the text, the four-character prefix is removed
                                    // only when the text starts with the configured encoded
                                    // less-than.
                                    if (memberNode.StartsWith(ResourceStrings.EncodedLessThan()))
                                        _columnValue = memberNode.Substring(4);
                                    else
                                        _columnValue = memberNode;
                                }
                                else
                                    _columnValue = memberNode.Substring(4, _index - 4);

                                // Clearing memberNode ends the loop after this last pair.
                                memberNode = string.Empty;
                            }
                            else
                            {
                                // The value skips four leading characters and runs up to the next
                                // line break; memberNode keeps that line break for the next pass.
                                _columnValue = memberNode.Substring(4, _index - 4);
                                memberNode = memberNode.Substring(_index);
                            }
                            // For an empty value, _firstChar keeps the value it had from the
                            // previous pair.
                            if (!String.IsNullOrEmpty(_columnValue))
                                _firstChar = _columnValue.Substring(0, 1);

                            // When the text from index 2 onward equals the configured encoded
                            // quote, the value becomes the HTML-decoded text from index 3.
                            if (_columnValue.Length > 2 && _columnValue.Substring(2) == ResourceStrings.EncodedQuote())
                                _columnValue = HttpUtility.HtmlDecode(_columnValue.Substring(3));

                            // Values starting with the configured hyphen lose their last six
                            // characters, clamped at zero: a 10-character value keeps 4 and a
                            // 4-character value becomes empty.
                            if (_firstChar == ResourceStrings.Hyphen())
                            {
                                int _removeIndex = _columnValue.Length - 6;

                                if (_removeIndex < 0) _removeIndex = 0;

                                _columnValue = _columnValue.ToString().Substring(0, (_removeIndex));
                            }

                            // A repeated name makes Add throw; the inner catch logs it and the
                            // loop goes on, because memberNode was already advanced.
                            _dictionary.Add(_columnNode.Trim(), _columnValue.Trim());
                        }
                        catch (Exception ex)
                        {
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapResponseCategory(), ResourceStrings.PropertyParseFailed(), ex.Message);
                        }
                    }

                    return _dictionary;
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapResponseCategory(), ResourceStrings.PropertyParseFailed(), ex.Message);
                    return new Dictionary<string, string>();
                }
            }

            /// <summary>
            /// Posts the SOAP request and reads the member node from the response.
            /// </summary>
            private string PostForm(string soapUrl, string action, string innerXml, bool resultsOnly, Stream responseStream, ref string membernodeResult)
            {
                string _finalValue;
                try
                {
                    var _soapMessage = string.Empty;
                    var _strBuilder = new StringBuilder();
                    byte[] _buffer = null;
                    int _pos = 0;
                    int _temp = 0;
                    HttpWebRequest _httpWebRequest = null;
                    HttpWebResponse _webResponse = null;
                    Stream _requestStream = null;
                    Stream _readStream = null;

                    // The envelope takes the path-encoded action and the owner's version, or the
                    // default client version when the owner has none.
                    _strBuilder.AppendFormat(ResourceStrings.SoapEnvelopeFormat(), UrlHelpers.EncodeUrlPath(action), string.IsNullOrEmpty(this.owner.version) ? ResourceStrings.DefaultClientVersion() : this.owner.version);
                    _strBuilder.Append(ResourceStrings.SoapBodyStart());
                    _strBuilder.Append(innerXml + ResourceStrings.NewLineText());
                    // The request body is sent as UTF-8, and its byte length drives the write loop
                    // below.
                    _buffer = Encoding.UTF8.GetBytes(_strBuilder.ToString());
                    _temp = _buffer.Length;

                    // The request goes to the given URL with the service suffix appended, built
                    // through the owner's factory.
                    _httpWebRequest = CreatePostRequest(soapUrl);

                    _httpWebRequest.Headers.Add(ResourceStrings.SoapActionHeader(), ResourceStrings.SoapActionValue());
                    _httpWebRequest.Method = ResourceStrings.PostMethod();
                    _httpWebRequest.ServicePoint.Expect100Continue = true;
                    // The timeout is 1,800,000 ms, which is 30 minutes.
                    _httpWebRequest.Timeout = 1800000;

                    try
                    {
                        _requestStream = _httpWebRequest.GetRequestStream();
                        _pos = 0;

                        // The body is written in 4096-byte chunks: a 10000-byte body is written as
                        // 4096, 4096 and 1808 bytes.
                        while (_temp > 0)
                        {
                            if (_temp > 4096)
                            {
                                _requestStream.Write(_buffer, _pos, 4096);
                                _temp -= 4096;
                                _pos += 4096;
                            }
                            else
                            {
                                _requestStream.Write(_buffer, _pos, _temp);
                                break;
                            }
                        }

                        _buffer = null;
                        _requestStream.Close();

                        // The request stream must be closed before GetResponse so the full body is
                        // sent first.
                        _webResponse = (HttpWebResponse)_httpWebRequest.GetResponse();
                        _readStream = _webResponse.GetResponseStream();

                        var _gotSoapEnv = false;
                        var _iByte = 0;
                        var _currentReadString = string.Empty;
                        StringBuilder _soapEnvelope = new StringBuilder();

                        // The reply is read one byte at a time and each byte is turned into one
                        // char, so this head is read as single-byte text and not decoded as UTF-8.
                        _iByte = _readStream.ReadByte();

                        while (!(_iByte < 0))
                        {
                            _soapEnvelope.Append(Convert.ToChar(_iByte));

                            // Every '<' restarts the candidate text, so only text beginning at the
                            // latest '<' is compared with the declaration marker.
                            if (_iByte == Convert.ToByte('<'))
                            {
                                _gotSoapEnv = true;
                                _currentReadString = string.Empty;
                            }

                            if (_gotSoapEnv)
                            {
                                _currentReadString += Convert.ToChar(_iByte).ToString();

                                // When the candidate equals the configured declaration text, one
                                // more byte is taken and reading stops; everything read so far
                                // becomes the member node text.
                                if (_currentReadString == ResourceStrings.Utf16XmlDeclaration())
                                {
                                    _iByte = _readStream.ReadByte();
                                    _soapEnvelope.Append(Convert.ToChar(_iByte));
                                    break;
                                }
                            }

                            _iByte = _readStream.ReadByte();
                        }

                        _soapEnvelope.Append(Convert.ToChar(_iByte));
                        membernodeResult = _soapEnvelope.ToString();

                        // Whatever follows the marker is copied into the caller's stream in
                        // 4096-byte blocks; the stream must be writable and seekable, since it is
                        // rewound for the caller.
                        if (responseStream != null)
                        {
                            byte[] _rBuffer = new byte[4096];
                            int _rBytes = 0;

                            _rBytes = _readStream.Read(_rBuffer, 0, _rBuffer.Length);

                            do
                            {
                                responseStream.Write(_rBuffer, 0, _rBytes);
                                Array.Clear(_rBuffer, 0, _rBuffer.Length);

                                _rBytes = _readStream.Read(_rBuffer, 0, _rBuffer.Length);
                            }
                            while (_rBytes > 0);

                            responseStream.Position = 0;
                        }

                        // The head is HTML-decoded before the result value is taken from it, and
                        // this decoded text is what reaches the caller through the ref parameter.
                        membernodeResult = UrlHelpers.DecodeHtmlText(membernodeResult, false);
                        _soapMessage = ExtractValue(membernodeResult, ResourceStrings.MemberResultNode());
                    }
                    catch (Exception _excep)
                    {
                        // On a request or read failure, the sent envelope and the partial message
                        // are both logged.
                        LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapResponseCategory(), ResourceStrings.SoapResponseFailed(), _strBuilder.ToString());
                        LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapResponseCategory(), ResourceStrings.SoapResponseFailed(), _soapMessage, _excep.Message);
                        // In this path the exception message becomes the return value, while an
                        // outer failure below returns an empty string.
                        _soapMessage = _excep.Message;
                    }
                    finally
                    {
                        // Streams and the response are closed on every path, so the connection is
                        // released even after a failure.
                        if (_readStream != null)
                        {
                            _readStream.Close();
                            _readStream.Dispose();
                            _readStream = null;
                        }

                        if (_webResponse != null)
                        {
                            _webResponse.Close();
                            _webResponse = null;
                        }

                        _httpWebRequest = null;
                    }

                    _finalValue = _soapMessage;
                }
                catch (Exception _excep)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapResponseCategory(), ResourceStrings.SoapResponseFailed(), _excep.Message);
                    _finalValue = string.Empty;
                }

                return _finalValue;
            }

            /// <summary>
            /// Get the inner Text of an Xml node.
            /// </summary>
            /// <param name="xmlDocument"></param>
            /// <param name="xmlNode"></param>
            /// <returns></returns>
            private string ExtractValue(string xmlDocument, string xmlNode)
            {
                // Returns the trimmed text after the node name and colon, up to the next
                // closing-tag start, or an empty string when the node is missing or the positions
                // are invalid.
                int _startPos, _endPos, _temp;
                string _startNode, _outerXml;

                try
                {
                    _startPos = 0;
                    _endPos = 0;
                    _temp = 0;
                    _startNode = string.Empty;
                    _startNode = xmlNode + ResourceStrings.Colon();
                    _startPos = xmlDocument.IndexOf(_startNode);

                    if (_startPos == -1)
                    {
                        _outerXml = string.Empty;
                        return _outerXml;
                    }

                    // Text begins right after the colon: a 6-character node name found at index 10
                    // gives a start index of 17.
                    _temp = _startPos + xmlNode.Length + 1;
                    // The end is searched from the node's start, so the first closing tag after it
                    // marks the end of the value.
                    _endPos = xmlDocument.IndexOf(ResourceStrings.ClosingTagStart(), _startPos);
                    _outerXml = xmlDocument.Substring(_temp, (_endPos) - (_temp)).Trim();
                }
                catch (Exception ex)
                {
                    // With no closing tag after the node, the end index is -1 and Substring
                    // throws; that case is logged and yields an empty string.
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SoapResponseCategory(), ResourceStrings.OuterTextFailed(), ex.Message);
                    _outerXml = string.Empty;
                }

                return _outerXml;
            }

            /// <summary>
            /// Indicates whether cached version properties are not to be used.
            /// </summary>
            private bool IsConfigIncomplete
            {
                // True when the owner has no server version text or its version family, cast to
                // int, is below 2.
                get { return string.IsNullOrWhiteSpace(this.owner.ServerVersion) || (int)this.owner.VersionFamily < 2; }
            }

            /// <summary>
            /// Gets HttpWebRequest object for SOAP services.
            /// </summary>
            /// <param name="url"></param>
            /// <returns></returns>
            private HttpWebRequest CreatePostRequest(string url)
            {
                // SOAP requests append the service suffix to the site URL and use the owner's
                // request settings.
                return owner.CreateWebRequest(url + ResourceStrings.AsmxSuffix());
            }

            /// <summary>
            /// Gets HttpWebRequest object for Atom services.
            /// </summary>
            /// <param name="url"></param>
            /// <returns></returns>
            private HttpWebRequest CreateGetRequest(string url)
            {
                // The other request kind appends the client service path to the site URL instead.
                return owner.CreateWebRequest(url + ResourceStrings.ClientServicePath());
            }

            /// <summary>
            /// Result of an RPC form request.
            /// </summary>
            internal struct RpcResult
            {
                /// <summary>
                /// Both members are plain string properties with no checks, so each starts null in
                /// a default instance.
                /// </summary>
                internal string RpcMessage { get; set; }

                internal string RpcMetadata { get; set; }
            }
        }
    }
}
