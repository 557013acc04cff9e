/*
 * Fills in the Web's properties for SiteMetadataLoader in one of two ways: by reading XML returned
 * from REST requests, or by awaiting values from the connector. Both write into the fields of
 * LoaderBase, which the owner's properties read back, so those fields stay null or Guid.Empty
 * until MountAsync has finished. The REST loader logs and swallows its errors, while the context
 * loader lets them reach the caller.
 */
using System;
using System.Threading;
using System.Threading.Tasks;
using System.Web;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;

namespace App.Principals
{
    partial class SiteMetadataLoader
    {
        /// <summary>
        /// Reads selected properties out of a document of type T that has already been loaded.
        /// </summary>
        private interface IDocumentLoader<T> where T : class
        {
            void LoadProperties(T document);
        }

        private abstract class LoaderBase
        {
            protected internal string Title, RelativeUrl, AbsoluteUrl, Category, Version, Owner;
            protected internal Guid Id;
            protected readonly SiteMetadataLoader parent;
            protected readonly SharePointClient client;

            /// <summary>
            /// The client is copied from the owner, which assigns its _WebApiHandler before it
            /// builds the loader; if the loader were built earlier, client would be null.
            /// </summary>
            protected LoaderBase(SiteMetadataLoader web)
            {
                this.parent = web;
                this.client = web._WebApiHandler;
            }

            protected internal abstract Task MountAsync();
        }

        private sealed class RestLoader : LoaderBase, IDocumentLoader<XPathNavigator>
        {
            public RestLoader(SiteMetadataLoader web) : base(web) { }

            /// <summary>
            /// Fills only Title and RelativeUrl from the given navigator. Any exception is logged
            /// and not rethrown, so a value set before the failure stays in place.
            /// </summary>
            public void LoadProperties(XPathNavigator document)
            {
                try
                {
                    this.Title = XPathExtensions.GetValueOrEmpty(document.SelectSingleNode(ResourceStrings.XmlTitleTag(), SharePointClient.DefaultNamespaces));
                    this.RelativeUrl = XPathExtensions.GetValueOrEmpty(document.SelectSingleNode(ResourceStrings.XmlServerRelativeUrlTag(), SharePointClient.DefaultNamespaces));
                }
                catch (Exception ex)
                {
                    LogHost.CurrentInstance().WriteError(Guid.Empty, ResourceStrings.EventAreaWeb(), ResourceStrings.EventMessageWebObjectPropertiesLoadingException(), new string[] { ex.Message });
                }
            }

            /// <summary>
            /// Makes two requests one after the other: the first for title, URL and Id, the second
            /// for category, version and owner. The second request runs even if the first returned
            /// no document. An exception at any step is logged and swallowed, so fields already set
            /// keep their new values and the rest keep their earlier ones.
            /// </summary>
            protected internal override async Task MountAsync()
            {
                try
                {
                    var url = String.Format(ResourceStrings.RestWebSelectUrl(), this.parent.Context.Site.Url, this.parent.Context.Parent.RelativePath, this.parent.Context.RelativePath);
                    var xPathDocument = await this.parent._WebApiHandler.LoadXmlDocumentAsync(url, default(CancellationToken));
                    if (xPathDocument != null)
                    {
                        var navigator = xPathDocument.CreateNavigator();
                        // Each matching node overwrites the same fields, so with several matches
                        // the last one wins, and with none the fields are left unchanged.
                        var iterator = navigator.Select(ResourceStrings.XmlListDataTag(), SharePointClient.DefaultNamespaces);
                        while (iterator.MoveNext())
                        {
                            XPathNavigator current = iterator.Current;
                            this.Title = XPathExtensions.GetValueOrEmpty(current.SelectSingleNode(ResourceStrings.XmlTitleTag(), SharePointClient.DefaultNamespaces));
                            this.RelativeUrl = XPathExtensions.GetValueOrEmpty(current.SelectSingleNode(ResourceStrings.XmlServerRelativeUrlTag(), SharePointClient.DefaultNamespaces));
                            // Resolves the server-relative path against the parent site URL, then
                            // decodes escapes, so a %20 in the path becomes a space.
                            this.AbsoluteUrl = HttpUtility.UrlDecode(new Uri(new Uri(this.parent.Context.Parent.Site.Url), this.RelativeUrl).AbsoluteUri);
                            var value = XPathExtensions.GetValueOrEmpty(current.SelectSingleNode(ResourceStrings.XmlIdTag(), SharePointClient.DefaultNamespaces));
                            // A missing Id is not treated as an error: Id becomes Guid.Empty and a
                            // warning naming the absolute URL is logged, and any failure of that
                            // logging is suppressed.
                            if (String.IsNullOrWhiteSpace(value))
                            {
                                this.Id = Guid.Empty;
                                LogHost.ExecuteWithoutException(() => LogHost.CurrentInstance().WriteWarning(Guid.Empty, ResourceStrings.EventAreaWeb(), ResourceStrings.EventMessageUnexpectedErrorDetails(), new string[] { ResourceStrings.EventMessageNotAvailable(), this.AbsoluteUrl }));
                            }
                            else
                            {
                                // Text that is not a valid Guid makes this constructor throw, and
                                // the outer catch logs it.
                                this.Id = new Guid(value);
                            }
                        }
                    }
                    // Built from the connector's parent path and its own relative path, using the
                    // same object that Context returns.
                    var url2 = String.Format(ResourceStrings.RestWebConfigurationDataSelectUrl(), this.parent.Context.Site.Url, this.parent._Connector.Parent.RelativePath, this.parent._Connector.RelativePath);
                    var xPathDocument2 = await this.parent._WebApiHandler.LoadXmlDocumentAsync(url2, default(CancellationToken));
                    if (xPathDocument2 != null)
                    {
                        var current2 = xPathDocument2.CreateNavigator();
                        this.Category = XPathExtensions.GetValueOrEmpty(current2.SelectSingleNode(ResourceStrings.XmlTemplateNameTag(), SharePointClient.DefaultNamespaces));
                        this.Version = XPathExtensions.GetValueOrEmpty(current2.SelectSingleNode(ResourceStrings.XmlLanguageTag(), SharePointClient.DefaultNamespaces));
                        this.Owner = XPathExtensions.GetValueOrEmpty(current2.SelectSingleNode(ResourceStrings.XmlPCMigrationStatus(), SharePointClient.DefaultNamespaces));
                    }
                }
                catch (Exception ex)
                {
                    LogHost.CurrentInstance().WriteError(Guid.Empty, ResourceStrings.EventAreaWeb(), ResourceStrings.EventMessageUnexpectedErrorDetails(), new string[] { ex.Message });
                }
            }
        }

        private sealed class ContextLoader : LoaderBase
        {
            public ContextLoader(SiteMetadataLoader web) : base(web) { }

            /// <summary>
            /// Awaits the title, relative URL and Id from the connector in turn, and reads
            /// language, owner and template directly. No exception is caught here.
            /// </summary>
            protected internal override async Task MountAsync()
            {
                var title = await this.parent._Connector.TitleAsync;
                this.Title = title;

                var serverRelativeUrl = await this.parent._Connector.ServerRelativeUrlAsync;
                this.RelativeUrl = serverRelativeUrl;
                // Computed only after the relative URL has been awaited, and resolved and decoded
                // the same way as in the REST loader.
                this.AbsoluteUrl = HttpUtility.UrlDecode(new Uri(new Uri(this.parent.Context.Parent.Site.Url), this.RelativeUrl).AbsoluteUri);

                this.Version = this.parent._Connector.Language;
                this.Owner = this.parent._Connector.Owner;
                this.Category = this.parent._Connector.Template;

                var webId = await this.parent._Connector.Id;
                this.Id = webId;
            }
        }
    }
}
