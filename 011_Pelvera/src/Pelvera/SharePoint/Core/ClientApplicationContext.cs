/*
 * Wraps an MSAL public client application so a desktop app can sign users in and reuse their
 * tokens across runs. The token cache is kept in a file encrypted with DPAPI for the current
 * Windows user. MSAL calls the before-access hook to load that file and the after-access hook to
 * save it when the cache changed. AuthenticateAsync tries a silent token first and falls back to
 * an interactive prompt, parented to a WPF or WinForms window if one is set. The Create*Context
 * methods hand this instance to the matching context factories.
 */
using Microsoft.Identity.Client;
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Threading.Tasks;
using System.Web;
using System.Collections.Concurrent;
using System.Net.Http.Headers;
using System.Windows.Forms;
using System.Windows.Interop;
using System.Windows;
using System.IO;
using Pelvera.SharePoint.Core.OneDrive;
using Pelvera.SharePoint.Core.Teams;

namespace Pelvera.SharePoint.Core {
    public sealed class ClientApplicationContext {

        /// <summary>
        /// Lock object that keeps cache file reads and writes on this instance from overlapping.
        /// Two instances pointing at the same file are not locked against each other.
        /// </summary>
        private readonly object _ = new object();

        private ClientApplicationContext(IPublicClientApplication _app,
            string appId,
            string cacheFile) {

            ClientApp = _app;
            ClientID = appId;
            CacheFilePath = cacheFile;
            TokenCache = _app.UserTokenCache;
            // The hooks are registered here, before any token call can run, so every cache access
            // goes through the file.
            TokenCache.SetBeforeAccess(BeforeAccessCallback);
            TokenCache.SetAfterAccess(AfterAccessCallback);
        }

        internal String ClientID { get; }
        internal ITokenCache TokenCache { get; }
        internal String CacheFilePath { get; }
        internal IPublicClientApplication ClientApp { get; }
        internal AuthenticationResult AuthResult { get; }
        /// <summary>
        /// Static, so one window is shared by every instance. AuthenticateAsync prefers
        /// ParentWindowXaml when both are set.
        /// </summary>
        public static System.Windows.Forms.Form ParentWindow { get; set; }
        public static Window ParentWindowXaml { get; set; }

        void BeforeAccessCallback(TokenCacheNotificationArgs args) {
            lock (_) {
                // Passes null when no cache file exists yet, as on first run. A file written under
                // another Windows user cannot be decrypted here, because the scope is CurrentUser.
                args.TokenCache.DeserializeMsalV3(System.IO.File.Exists(CacheFilePath)
                    ? ProtectedData.Unprotect(System.IO.File.ReadAllBytes(CacheFilePath),
                                              null,
                                              DataProtectionScope.CurrentUser)
                    : null);
            }
        }



        void AfterAccessCallback(TokenCacheNotificationArgs args) {
            // Writes only when MSAL reports a change, so token reads that change nothing do not
            // rewrite the file.
            if (args.HasStateChanged) {
                lock (_) {

                    System.IO.File.WriteAllBytes(CacheFilePath,
                                       ProtectedData.Protect(args.TokenCache.SerializeMsalV3(),
                                                             null,
                                                             DataProtectionScope.CurrentUser)
                                       );
                }
            }
        }

        public static ClientApplicationContext Create(String clientId, String cacheFilePath) {

            // The "organizations" authority in the public Azure cloud accepts work or school
            // accounts from any tenant, but not personal Microsoft accounts.
            return new ClientApplicationContext(PublicClientApplicationBuilder.Create(clientId)
                                                .WithAuthority(AzureCloudInstance.AzurePublic, "organizations")
                                                .Build(),
                clientId, cacheFilePath);

        }


        public async Task<AuthenticationResult> AuthenticateAsync(String[] scopes,String[] extraScopes) {

            AuthenticationResult result = null;
            IEnumerable<IAccount> accounts = await ClientApp.GetAccountsAsync();
            var firstAccount = accounts.FirstOrDefault();

            try {
                
                // With no cached account, firstAccount is null and the silent call throws
                // MsalUiRequiredException, which leads to the interactive path.
                result = await ClientApp.AcquireTokenSilent(scopes, firstAccount)
                                         .ExecuteAsync();
            }
            catch (MsalUiRequiredException ex) {
                 Tracer.WriteWarning(Guid.Empty, 
                    nameof(ClientApplicationContext), 
                    nameof(AuthenticateAsync), ex.Message );
                try {
                    // SelectAccount shows the account picker. The extra scopes are consented to
                    // now, but the returned token covers only scopes.
                    var builder = ClientApp.AcquireTokenInteractive(scopes)
                      .WithAccount(accounts.FirstOrDefault())
                      .WithPrompt(Prompt.SelectAccount)
                      .WithExtraScopesToConsent(extraScopes);


                    if (ParentWindowXaml != null) {
                        builder = builder.WithParentActivityOrWindow(new WindowInteropHelper(ParentWindowXaml).Handle); //for WPF integration
                    } else if (ParentWindow != null) {
                        builder = builder.WithParentActivityOrWindow(ParentWindow.Handle); //for WinForms integration
                    }

                    result = await builder.ExecuteAsync();


                } catch (MsalException ex2) {
                    // On failure the error is logged and null is returned, so callers must handle
                    // a null result.
                    Tracer.WriteError(Guid.Empty, nameof(ClientApplicationContext),
                        nameof(AuthenticateAsync), ex2.Message );
                }
            }
            catch(Exception ex) {
                Tracer.WriteError(Guid.Empty, nameof(ClientApplicationContext), 
                    nameof(AuthenticateAsync), ex.Message);
            }

            return result;
        }


        public Task<ClaimsContext> CreateContextAsync(Uri serviceUrl, String[] scopes) {

            return ClaimsContext.CreateContextCore(this,serviceUrl,scopes);
        }

        public Task<SPClaimsContext> CreateSharePointContextAsync(String url) {

            return SPClaimsContext.CreateAsync(this, url);
        }

        public Task<SPClaimsContext> CreateSharePointContextAsync(String url,String[] scopes) {

            return SPClaimsContext.CreateAsync(this, url, scopes);
        }

        public Task<SPClaimsContext> CreateSharePointContextWithFullControlAsync(string url) {

            return SPClaimsContext.CreateWithFullControlAsync(this,url);
        }

        public Task<M365Context> CreateM365ContextAsync(String[] scopes) {

            return M365Context.CreateAsync(this, false, scopes);
        }

        public Task<M365Context> CreateM365ContextAsync(String[] scopes,bool isOneDrive) {

            return M365Context.CreateAsync(this, isOneDrive, scopes);
        }

        public Task<TeamContext> CreateTeamContextAsync(String[] scopes) {

            return TeamContext.CreateAsync(this, scopes);
        }


        public async Task<String> GetAccessTokenAsync(String[] scopes) {

            // Returns an empty string instead of null when authentication failed.
            return (await AuthenticateAsync(scopes,new String[] { }))?.AccessToken ?? String.Empty;
        }

        public String[] CreateSharePointResource(String url) {

            // An invalid URL string throws UriFormatException from the Uri constructor.
            return CreateSharePointResource(new Uri(url), "allsites.read");
        }

        public String[] CreateSharePointResource(Uri uri, String scope = "allsites.read") {
            String resource = uri.GetLeftPart(UriPartial.Authority) + "//" + scope;
            return new String[] { resource };
        }

    }
}
