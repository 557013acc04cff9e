/*
 * Creates an authenticated Microsoft Graph context, then works out the signed-in user's SharePoint
 * admin and personal site URLs. CreateAsync authenticates through the application context and
 * builds the context over a progress-reporting HTTP handler. It then calls MountAsync, which reads
 * the user's directory memberships and decides whether the user holds a SharePoint admin role.
 * Admins get a tenant admin URL, derived from the root site's hostname, plus their personal drive
 * URL. Non-admins get only the personal URL, and only when OneDrive is requested. The Graph
 * lookups log and swallow their exceptions, so a failure shows up as a null or empty URL instead
 * of a throw.
 */
using Microsoft.Identity.Client;
using Microsoft.SharePoint.Client;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Handlers;
using System.Threading.Tasks;

namespace Pelvera.SharePoint.Core.OneDrive
{
    public sealed class M365Context : ClaimsContext, IContextRefreshable, IDisposable
    {
        #region Static
        /// <summary>
        /// Returns null when authentication yields no result; otherwise the context is mounted
        /// before it is returned, so callers receive URLs and the admin flag already resolved.
        /// </summary>
        internal static async Task<M365Context> CreateAsync(ClientApplicationContext appContext, bool isOneDrive, string[] scopes)
        {
            var authResult = await appContext.AuthenticateAsync(scopes, new string[0]);

            M365Context context = null;
            if (authResult != null)
            {
                context = new M365Context(new ProgressMessageHandler(new HttpClientHandler()), appContext, authResult, scopes);
                await context.MountAsync(isOneDrive);
            }

            return context;
        }
        #endregion

        #region
        /// <summary>
        /// The Graph root is handed to the base class; the requests below use relative paths such
        /// as v1.0/me/drives.
        /// </summary>
        private M365Context(ProgressMessageHandler progressMessageHandler, ClientApplicationContext applicationContext, AuthenticationResult authenticationResult, string[] scopes)
            : base(new Uri("https://graph.microsoft.com"), progressMessageHandler, applicationContext, authenticationResult, scopes) { }
        #endregion

        #region Properties
        /// <summary>
        /// Each call overwrites both URLs; they become null when the lookup fails, the status is
        /// unsuccessful, or the user is neither an admin nor asking for OneDrive.
        /// </summary>
        public async System.Threading.Tasks.Task MountAsync(bool isOneDrive)
        {
            var urlInfo = await GetAdminOrPersonalUrlAsync(isOneDrive);
            AdminUrl = urlInfo?.AdminUrl;
            PersonalUrl = urlInfo?.PersonalUrl;
        }

        public string AdminUrl { get; private set; }
        public string PersonalUrl { get; private set; }

        private async Task<URLInfo> GetAdminOrPersonalUrlAsync(bool isOneDrive)
        {
            URLInfo urlInfo = null;
            try
            {

                // The user is addressed by the UniqueId of the authentication result, and only
                // response headers are awaited before the body is read.
                var usersMemberOfRestResponseMessage = await _core.GetAsync(string.Format("v1.0/users/{0}/memberOf", _authResult.UniqueId), HttpCompletionOption.ResponseHeadersRead);

                using (usersMemberOfRestResponseMessage)
                {
                    // Read and parse the JSON response.

                    if (usersMemberOfRestResponseMessage.IsSuccessStatusCode)
                    {
                        var jsonResponse = await usersMemberOfRestResponseMessage.Content.ReadAsStringAsync();
                        dynamic users = JObject.Parse(jsonResponse);

                        try
                        {
                            var roles = new List<OneDriveInfo>();
                            // A membership entry lacking displayName or @odata.type makes the
                            // dynamic access throw; the inner catch logs it and urlInfo stays
                            // null.
                            foreach (dynamic value in users.value)
                            {
                                roles.Add(new OneDriveInfo { Name = value["displayName"].Value, Type = value["@odata.type"].Value });
                            }
                            // The admin flag is set before the URL lookups, so it stays true even
                            // if both of those return empty strings.
                            if (CheckAdminRole(roles))
                            {
                                _isAdmin = true;

                                string adminUrlPrefix = await GetTenantDefaultSite();
                                var personalSiteUrl = await GetPersonalSiteUrlAsync();

                                urlInfo = new URLInfo { AdminUrl = adminUrlPrefix, PersonalUrl = personalSiteUrl };
                            }
                            else if (isOneDrive)
                            {
                                // A non-admin who does not request OneDrive never reaches here, so
                                // _isAdmin keeps its previous value.
                                _isAdmin = false;

                                var personalSiteUrl = await GetPersonalSiteUrlAsync();

                                // AdminUrl is an empty string, not null, which separates a
                                // resolved non-admin result from a failed lookup.
                                urlInfo = new URLInfo { AdminUrl = string.Empty, PersonalUrl = personalSiteUrl };
                            }
                        }
                        catch (Exception ex) { Log.WriteError(Guid.Empty, "M365Context", "GetAdminOrPersonalUrlAsync-Inner", ex.Message); }
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteError(Guid.Empty, "M365Context", "GetAdminOrPersonalUrlAsync", ex.Message);
            }

            return urlInfo;
        }

        private bool CheckAdminRole(IEnumerable<OneDriveInfo> roles)
        {
            string[] adminRoles =
            {
                "Global Administrator",
                "SharePoint Administrator",
                "Company Administrator",
                "SharePoint Service Administrator"
            };

            try
            {
                // Only entries typed as directory roles count, so a group whose display name
                // matches an admin role is ignored; the type match is case-sensitive, the
                // role-name match is not.
                foreach (OneDriveInfo role in roles.Where(w =>
                    String.Equals(w.Type, "#microsoft.graph.directoryRole", StringComparison.InvariantCulture)))
                {
                    if (adminRoles.Contains(role.Name, StringComparer.InvariantCultureIgnoreCase)) return true;
                }
            }
            catch (Exception ex)
            {
                Log.WriteError(Guid.Empty, "M365Context", "CheckAdminRole", ex.Message);
            }

            return false;
        }

        private async Task<string> GetPersonalSiteUrlAsync()
        {
            string personalSiteUrl = string.Empty;
            try
            {
                using (var httpResponseMessage = await _core.GetAsync("v1.0/me/drives", HttpCompletionOption.ResponseHeadersRead))
                {
                    if (httpResponseMessage.IsSuccessStatusCode)
                    {
                        var userOneDriveInfo = await httpResponseMessage.Content.ReadAsStringAsync();
                        dynamic driveInfo = JObject.Parse(userOneDriveInfo);
                        // Only the first drive's webUrl is taken; an empty list leaves the empty
                        // string.
                        foreach (dynamic value in driveInfo.value)
                        {
                            personalSiteUrl = value["webUrl"];
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteError(Guid.Empty, "M365Context", "GetPersonalSiteUrlAsync", ex.Message);
            }

            return personalSiteUrl;
        }

        private async Task<string> GetTenantDefaultSite()
        {
            string tenantDefaultSiteUrl = string.Empty;
            try
            {
                using (var httpResponseMessage = await _core.GetAsync("v1.0/sites/root", HttpCompletionOption.ResponseHeadersRead))
                {
                    if (httpResponseMessage.IsSuccessStatusCode)
                    {
                        var sharepointSite = await httpResponseMessage.Content.ReadAsStringAsync();
                        dynamic sharepointSiteInfo = JObject.Parse(sharepointSite);
                        // If siteCollection is absent, the dynamic access throws and the catch
                        // below returns an empty string.
                        string hostName = sharepointSiteInfo.siteCollection.hostname;
                        if (!String.IsNullOrEmpty(hostName))
                        {
                            var spUrlName = hostName.Split('.')[0]; //contoso
                            tenantDefaultSiteUrl = "https://" + spUrlName + "-admin.sharepoint.com";
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteError(Guid.Empty, "M365Context", "GetTenantDefaultSite", ex.Message);
            }

            return tenantDefaultSiteUrl;
        }
        #endregion

        #region Interface Implementations

        string _teamsSchemaJson = string.Empty;

        bool _isAdmin;

        /// <summary>
        /// Meaningful only after MountAsync has run; until then it is false.
        /// </summary>
        public bool IsAdmin
        {
            get
            {
                return _isAdmin;
            }
        }

        public string UserName
        {
            get
            {
                return _accountName;
            }
        }

        /// <summary>
        /// Always reports refresh support, and CoreContext exposes the same core client that the
        /// Graph calls above use.
        /// </summary>
        bool IContextRefreshable.IsRefreshSupported
        {
            get
            {
                return true;
            }
        }

        IContextCore IContextRefreshable.CoreContext
        {
            get
            {
                return _core;
            }
        }
        #endregion

    }
}
