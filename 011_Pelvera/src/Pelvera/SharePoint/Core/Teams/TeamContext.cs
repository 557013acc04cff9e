/*
 * Connects to Microsoft Graph with a token from the application context and caches the tenant's
 * teams. CreateAsync authenticates, builds the context, mounts it to read the root site URL and,
 * when needed, the tenant id, then publishes it as the static CurrentContext. The team list is
 * loaded once, on first use, through an AsyncLazy that runs GetTeamsAsync; lookups by id and the
 * raw JSON text come from that shared load. The fetch methods log exceptions and return empty,
 * default or partial results instead of throwing.
 */
using Microsoft.Identity.Client;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http.Headers;
using System.Threading;
using System.Threading.Tasks;
using Pelvera.SharePoint.Core.Logging;
using Pelvera.SharePoint.Core.Utilities;

namespace Pelvera.SharePoint.Core.Teams
{
    public sealed class TeamContext : ClaimsContext, IContextRefreshable
    {
        private readonly AsyncLazy<List<TeamCache>> _teams;
        private static TeamContext _currentContext;
        private string _teamsSchemaJson = string.Empty;

        private TeamContext(System.Net.Http.Handlers.ProgressMessageHandler httpHandler, ClientApplicationContext appContext, AuthenticationResult authResult, string[] scopes) :
            base(new Uri("https://graph.microsoft.com"), httpHandler, appContext, authResult, scopes)
        {
            // Nothing is fetched here; GetTeamsAsync runs only when Teams, GetTeamByIdAsync or
            // TeamsSchemaJson first reads the lazy value.
            _teams = new AsyncLazy<List<TeamCache>>(() =>
            {
                return GetTeamsAsync();

            }, LazyThreadSafetyMode.PublicationOnly);
        }

        internal static async Task<TeamContext> CreateAsync(ClientApplicationContext appContext, string[] scopes)
        {
            TeamContext curContext = null;

            var authResult = await appContext.AuthenticateAsync(scopes, new string[0]);

            // When authentication yields null, no context is built, null is returned and
            // CurrentContext keeps its previous value.
            if (authResult != null)
            {
                var handler = new System.Net.Http.Handlers.ProgressMessageHandler(new System.Net.Http.HttpClientHandler());
                curContext = new TeamContext(handler, appContext, authResult, scopes);
                // The bool from MountAsync is not checked, so the context becomes current even if
                // the root URL or tenant id could not be read.
                await curContext.MountAsync();
                TeamContext.CurrentContext = curContext;
            }

            return curContext;
        }

        public override async Task<bool> MountAsync()
        {
            RootSiteUrl = await GetRootSiteUrlAsync();
            // Graph is asked for the tenant id only when the base class has none.
            if (String.IsNullOrWhiteSpace(TenantId))
            {
                var tid = await GetTenantIdAsync();
                _tenantId = tid.ToString();
            }

            // True only when both the root site URL and the tenant id are non-blank.
            return (!String.IsNullOrWhiteSpace(RootSiteUrl) && !String.IsNullOrWhiteSpace(TenantId));
        }

        public string RootSiteUrl { get; private set; }

        private async Task<string> GetRootSiteUrlAsync()
        {
            string url = String.Empty;

            try
            {
                string relativeUrl = "v1.0/sites/root";
                var response = await GetResponseStringAsync(relativeUrl, CancellationToken.None);
                dynamic json = JObject.Parse(response);
                // Reads webUrl from the root site response; on a failed request or bad JSON the
                // catch leaves url as an empty string.
                url = json.webUrl;
            }
            catch (Exception ex)
            {
                Log.Current.WriteError(Guid.Empty, "TeamContext", "GetRootSiteUrlAsync", ex.Message);
            }

            return url;
        }

        internal async Task<Guid> GetTenantIdAsync()
        {
            Guid tenantId = Guid.Empty;

            try
            {
                string relativeUrl = "v1.0/organization";
                var response = await GetResponseStringAsync(relativeUrl, CancellationToken.None);
                dynamic json = JObject.Parse(response);
                var values = json["value"];

                // Returns the id of the first organization entry; an empty value array falls
                // through to Guid.Empty.
                foreach (var value in values)
                {
                    tenantId = value.id;
                    return tenantId;
                }
            }
            catch (Exception ex)
            {
                Log.Current.WriteError(Guid.Empty, "TeamContext", "GetTenantIdAsync", ex.Message);
            }

            return tenantId;
        }

        public async Task<List<TeamCache>> GetTeamsAsync()
        {
            List<TeamCache> result = new List<TeamCache>();

            try
            {
                // Asks the beta groups endpoint only for groups whose resourceProvisioningOptions
                // contain 'Team'.
                string relativeUrl = "beta/groups?$filter=resourceProvisioningOptions/Any(x:x eq 'Team')";
                while (!String.IsNullOrEmpty(relativeUrl))
                {
                    var response = await GetResponseStringAsync(relativeUrl, CancellationToken.None);
                    // Overwritten on every page, so after paging it holds only the last page's raw
                    // response.
                    _teamsSchemaJson = response;
                    dynamic json = JObject.Parse(response);
                    var values = json["value"];

                    foreach (var value in values)
                    {
                        TeamCache _newteam = new TeamCache(this, value);
                        result.Add(_newteam);
                    }

                    string nextLink = (string)json["@odata.nextLink"];
                    relativeUrl = String.IsNullOrEmpty(nextLink) ? null : new Uri(nextLink).PathAndQuery.TrimStart('/');
                }
                
            }
            catch (Exception ex)
            {
                // A failure partway through paging still returns the teams gathered from earlier
                // pages.
                Log.Current.WriteError(Guid.Empty, "TeamContext", "GetTeamsAsync", ex.Message);
            }

            return result;
        }

        private async Task<TeamCache> GetTeamCacheByIdAsync(Guid id)
        {
            try
            {
                // Awaits the shared cached load, so only the first lookup fetches from Graph.
                var teams = await Teams;
                var team = teams.FirstOrDefault(x => x.ID.Equals(id));
                if (team == null)
                {
                    // A missing id is logged and null is returned.
                    Log.Current.WriteError(Guid.Empty, "TeamContext", "GetTeamCacheByIdAsync", id.ToString(), "Team not found");
                }

                return team;
            }
            catch (Exception ex)
            {
                Log.Current.WriteError(Guid.Empty, "TeamContext", "GetTeamCacheByIdAsync", ex.Message);
            }

            return null;
        }

        private async Task<string> GetTeamsSchemaJsonAsync()
        {
            // A blank value means no page has been read yet, so awaiting the team load fills it.
            if (String.IsNullOrWhiteSpace(_teamsSchemaJson))
            {
                await _teams.Value;
            }
            return _teamsSchemaJson;
        }

        public Uri BaseAddress { get; private set; }

        /// <summary>
        /// Holds whichever context CreateAsync published most recently.
        /// </summary>
        public static TeamContext CurrentContext { get => _currentContext; set => _currentContext = value; }

        public Task<List<TeamCache>> Teams { get => _teams.Value; }

        public Task<TeamCache> GetTeamByIdAsync(Guid id)
        {
            return GetTeamCacheByIdAsync(id);
        }

        public Task<string> TeamsSchemaJson { get => GetTeamsSchemaJsonAsync(); }

        public string UserName => _accountName;
    }
}
