/*
 * Manages site collection administrator rights and site identity for the client's configured site.
 * The constructor picks a REST or SOAP provider from the client's handler type; InitializeAsync
 * must be awaited before SiteUrl, SitePath and SiteId hold real values, since until then they
 * return the provider's defaults of null strings and Guid.Empty. Granting and revoking admin
 * rights go through the tenant API in a fresh client context and do not depend on initialization.
 */
using App.Helpers;
using Diagnostics2;
using Microsoft.Online.SharePoint.TenantAdministration;
using Microsoft.SharePoint.Client;
using System;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.SiteDataManagement;

namespace App.Principals
{
    public class SiteAdminManager
    {
        private readonly SharePointClient client;
        private readonly SiteAdminManager.ProviderBase provider;

        /// <summary>
        /// Any handler type other than Rest selects the SOAP provider.
        /// </summary>
        internal SiteAdminManager(SharePointClient client)
        {
            this.client = client;
            if (this.client.ApiHandlerType2 == WebApiHandlerType.Rest)
            {
                this.provider = new SiteAdminManager.RestProvider(this);
            }
            else
            {
                this.provider = new SiteAdminManager.SoapProvider(this);
            }
        }

        /// <summary>
        /// Errors differ by provider: the REST path lets exceptions surface through the returned
        /// task, while the SOAP path logs them and completes normally.
        /// </summary>
        public Task InitializeAsync()
        {
            return this.provider.MountAsync();
        }

        /// <summary>
        /// Returns true only when the tenant query executes; otherwise false with the exception
        /// message in errorMessage, which stays empty on success. Each call opens and disposes its
        /// own ClientContext.
        /// </summary>
        private bool UpdateSiteAdmin(string siteUrl, bool isSiteAdmin, out string errorMessage)
        {
            bool succeeded = false;
            errorMessage = string.Empty;
            using (ClientContext context = this.client.CreateClientContext())
            {
                try
                {
                    // The change is only queued on the context here; nothing reaches the server
                    // until the query is executed on the next line.
                    new Tenant(context).SetSiteAdmin(siteUrl, this.client.RootUrl, isSiteAdmin);
                    ClientContextExtensions.ExecuteQueryWithRetry(context, 4, 80);
                    succeeded = true;
                }
                catch (Exception ex)
                {
                    errorMessage = ex.Message;
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SiteAdminLogSource(), ResourceStrings.SiteAdminError(), new string[1] { errorMessage });
                }
            }
            return succeeded;
        }

        public bool SetSiteAdmin(string siteUrl, out string errorMessage)
        {
            return this.UpdateSiteAdmin(siteUrl, true, out errorMessage);
        }

        public bool RemoveSiteAdmin(string siteUrl, out string errorMessage)
        {
            return this.UpdateSiteAdmin(siteUrl, false, out errorMessage);
        }

        public string SiteUrl
        {
            get
            {
                return this.provider.siteUrl;
            }
        }

        public string SitePath
        {
            get
            {
                return this.provider.sitePath;
            }
        }

        public Guid SiteId
        {
            get
            {
                return this.provider.siteId;
            }
        }

        public SharePointClient Context
        {
            get
            {
                return this.client;
            }
        }

        /// <summary>
        /// Fields are protected internal so the manager's SiteUrl, SitePath and SiteId properties
        /// can read what MountAsync stored.
        /// </summary>
        private abstract class ProviderBase
        {
            protected internal Guid siteId;
            protected internal string siteUrl;
            protected internal string sitePath;
            protected readonly SiteAdminManager owner;
            protected readonly SharePointClient context;

            protected internal abstract Task MountAsync();

            protected ProviderBase(SiteAdminManager owner)
            {
                this.owner = owner;
                this.context = this.owner.client;
            }
        }

        private sealed class RestProvider : SiteAdminManager.ProviderBase
        {
            internal RestProvider(SiteAdminManager owner)
              : base(owner)
            {
            }

            protected internal override async Task MountAsync()
            {
                // The configured site URL, minus trailing slashes, fills the REST URL format
                // before the XML is requested.
                string requestUrl = string.Format(ResourceStrings.SiteRestUrlFormat(), this.context.Options.SiteUrl.TrimEnd('/'));
                XPathDocument document = await this.context.LoadXmlDocumentAsync(requestUrl, new CancellationToken()).ConfigureAwait(false);
                this.ParseSiteInfo(document);
            }

            /// <summary>
            /// Finds the site info element, then reads its id, URL and server-relative path
            /// children. A value that is not a GUID makes new Guid throw FormatException, which
            /// escapes MountAsync; because siteId is assigned first, such a failure leaves siteUrl
            /// and sitePath unset.
            /// </summary>
            private void ParseSiteInfo(XPathDocument document)
            {
                XPathNavigator navigator = document.CreateNavigator().SelectSingleNode(ResourceStrings.SiteInfoXPath(), SharePointClient.DefaultNamespaces);
                this.siteId = new Guid(XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.SiteIdXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.SiteIdNodeName())));
                this.siteUrl = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.SiteUrlXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.SiteUrlNodeName()));
                this.sitePath = XPathExtensions.GetValueOrEmpty(XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.ServerRelativeUrlXPath(), SharePointClient.DefaultNamespaces), ResourceStrings.ServerRelativeUrlNodeName()));
            }
        }

        private sealed class SoapProvider : SiteAdminManager.ProviderBase
        {
            internal SoapProvider(SiteAdminManager owner)
              : base(owner)
            {
            }

            /// <summary>
            /// Any failure is logged and swallowed, so callers cannot tell from the task whether
            /// the fields were filled.
            /// </summary>
            protected internal override async Task MountAsync()
            {
                try
                {
                    using (SiteData siteData = new SiteData((ConnectorBase)this.context))
                    {
                        siteData.Url = this.context.Options.WebUrl.TrimEnd('/') + ResourceStrings.SiteDataServicePath();
                        // Both lookups run concurrently on one SiteData instance; WhenAll returns
                        // results in argument order, so index 0 holds the site and web URLs and
                        // index 1 the site URL and id.
                        Tuple<string, string>[] results = await Task.WhenAll<Tuple<string, string>>(SiteDataHelper.GetSiteAndWebUrlsAsync(siteData, this.context.Options.WebUrl), SiteDataHelper.GetSiteUrlAndIdAsync(siteData, this.context.Options.WebUrl));
                        Tuple<string, string> siteAndWebUrls = results[0];
                        Uri siteUri = new Uri(siteAndWebUrls.Item1);
                        this.siteUrl = siteAndWebUrls.Item1;
                        this.sitePath = siteUri.AbsolutePath;
                        Tuple<string, string> siteUrlAndId = results[1];
                        // On a parse failure TryParse leaves siteId as Guid.Empty while siteUrl
                        // and sitePath keep their values.
                        if (!Guid.TryParse(siteUrlAndId.Item2, out this.siteId))
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SiteMountLogSource(), ResourceStrings.SiteMountError(), new string[1]
                            {
                  ResourceStrings.InvalidSiteIdMessage()
                            });
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.SiteMountLogSource(), ResourceStrings.SiteMountError(), new string[1]
                    {
            ex.Message
                    });
                }
            }
        }
    }
}
