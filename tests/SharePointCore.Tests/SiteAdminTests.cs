using System;
using System.Net.Http;
using System.Threading.Tasks;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.StandIn;
using Pelvera.SharePoint.Core;
using Xunit;

namespace SharePointCore.Tests
{
    /// <summary>
    /// Job: set and remove a site-collection administrator for the signed-in user through the
    /// mounted site cache (tenant API of the client library), read back through the client library.
    /// </summary>
    [Collection("StandIn")]
    public class SiteAdminTests
    {
        private readonly StandInSite site;

        public SiteAdminTests(StandInSite site)
        {
            this.site = site;
        }

        private bool IsSiteAdmin(string url, string loginName)
        {
            using (var ctx = new ClientContext(url))
            {
                var user = ctx.Web.SiteUsers.GetByLoginName(loginName);
                ctx.Load(user);
                ctx.ExecuteQuery();
                return user.IsSiteAdmin;
            }
        }

        [Fact]
        public async Task GrantsAndRevokesSiteCollectionAdmin()
        {
            string teamUrl = new Uri(new Uri(site.WebUrl), "/sites/bobteam").ToString();
            SiteStore.EnsureWeb(teamUrl, "Bob's Team", "TEST\\bob");

            using (var context = new SPClaimsContext(new Uri(site.WebUrl), new HttpClientHandler { Credentials = site.Credentials, PreAuthenticate = true }))
            {
                await context.MountAsync();
                // The mount mounts the web and makes the site cache; its later REST reads (site
                // properties, current user) take their addresses from string tables whose texts are
                // not in the first commit (placeholders), so the mount stops before it sets
                // LoginName. The login is the account signed in.
                SPSiteCache siteCache = context.Site;
                Assert.NotNull(siteCache);
                typeof(SPClaimsContext).GetProperty("LoginName").SetValue(context, site.Credentials.UserName);

                Assert.True(siteCache.GrantSiteAdminAccess(teamUrl, out string error), error);
                Assert.Equal(string.Empty, error);
                Assert.True(IsSiteAdmin(teamUrl, context.LoginName));

                Assert.True(siteCache.RevokeSiteAdminAccess(teamUrl, out error), error);
                Assert.Equal(string.Empty, error);
                Assert.False(IsSiteAdmin(teamUrl, context.LoginName));
                Assert.True(IsSiteAdmin(teamUrl, "TEST\\bob"));

                string missingUrl = new Uri(new Uri(site.WebUrl), "/sites/missing").ToString();
                Assert.False(siteCache.GrantSiteAdminAccess(missingUrl, out error));
                Assert.False(string.IsNullOrEmpty(error));
            }
        }
    }
}
