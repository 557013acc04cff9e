// Entra ID (MSAL) entry points of SPClaimsContext that ClientApplicationContext calls (sign-in is not
// rebuilt; see the comment inside).
using System;
using System.Threading.Tasks;

namespace Pelvera.SharePoint.Core
{
    public partial class SPClaimsContext
    {
        // Entra ID (MSAL) entry points that ClientApplicationContext calls. Sign-in itself is not
        // rebuilt: the token comes from ClientApplicationContext.AuthenticateAsync, and the context
        // then carries it as a bearer token and mounts as the other entry points do.
        internal static Task<SPClaimsContext> CreateAsync(ClientApplicationContext appContext, string url)
        {
            return CreateAsync(appContext, url, new[] { GetLeftPart(UnescapeDataString(url)) + "/.default" });
        }

        internal static Task<SPClaimsContext> CreateWithFullControlAsync(ClientApplicationContext appContext, string url)
        {
            return CreateAsync(appContext, url, new[] { GetLeftPart(UnescapeDataString(url)) + "/AllSites.FullControl" });
        }

        internal static async Task<SPClaimsContext> CreateAsync(ClientApplicationContext appContext, string url, string[] scopes)
        {
            var authResult = await appContext.AuthenticateAsync(scopes, new string[0]);
            if (authResult == null)
                return null;
            IntializeNamespaces();
            string siteUrl = UnescapeDataString(url).TrimEnd('/');
            var context = new SPClaimsContext(new Uri(siteUrl), new System.Net.Http.HttpClientHandler());
            context.DefaultRequestHeaders.Authorization = new System.Net.Http.Headers.AuthenticationHeaderValue("Bearer", authResult.AccessToken);
            context._isOnline = true;
            await context.MountAsync();
            _currentContext = context;
            return context;
        }
    }
}
