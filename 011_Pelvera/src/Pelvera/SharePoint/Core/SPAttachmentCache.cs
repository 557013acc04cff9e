/*
 * Wraps one attachment of a SharePoint list item and hides two ways of reading it behind a handler
 * that the private constructor picks from the context's API type. The REST handler fills Name and
 * Url from a navigator, downloads the content through the list-item attachment endpoint, and
 * fetches the byte size with its own request. The client object model handler gets only a URL from
 * an XML element, so it reports size 0 and never copies. Each public constructor first runs the
 * private one, then hands its input to the handler's LoadProperties.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using System.Net.Http;
using System.IO;
using System.Web;
using Pelvera.SharePoint.Core.Extensions;
using Pelvera.SharePoint.Core.Utilities;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Represents a file attachement of a SharePoint list item.
    /// </summary>
    public class SPAttachmentCache
    {
        public enum FeatureSupported
        {
            CopyToStream = 0
        }

        private readonly BaseHandler handler;
        private readonly SPWebCache parentWeb;
        private readonly SPListCache parentList;
        private readonly SPItemCache parentItem;
        private readonly SPClaimsContext context;

        /// <summary>
        /// Fields are set before the switch because the BaseHandler constructor reads
        /// cache.context; if the handler were created first, its context would be null.
        /// </summary>
        private SPAttachmentCache(SPItemCache item)
        {
            context = item.Context;
            parentItem = item;
            parentList = item.ContainingList;
            parentWeb = item.ParentWeb;
            switch (context.ApiHandlerType)
            {
                case WebApiHandlerType.Rest:
                    handler = new RestHandler(this);
                    break;
                default:
                    handler = new OMHandler(this);
                    break;
            }
        }

        /// <summary>
        /// Construct a SPAtachmentCache for item (source: SharePoint XML from HTTP request)
        /// </summary>
        /// <param name="item">List item with the Attachements</param>
        /// <param name="navigator">SP XML</param>
        internal SPAttachmentCache(SPItemCache item, XPathNavigator navigator)
            : this(item)
        {
            (handler as IHandler<XPathNavigator>).LoadProperties(navigator);
        }

        /// <summary>
        /// Construct a SPAtachmentCache for item (source: XML from SP.WEB)
        /// </summary>
        /// <param name="item">List item with the Attachements</param>
        /// <param name="document">SP XML</param>
        internal SPAttachmentCache(SPItemCache item, XmlElement document)
            : this(item)
        {
            (handler as IHandler<XmlElement>).LoadProperties(document);
        }



        /// <summary>
        /// Filename without the path
        /// </summary>
        public string Name => handler.Name;

        /// <summary>
        /// """Server relative URL"""
        /// </summary>
        public string Url => handler.Url;

        /// <summary>
        /// Size of the attachement in bytes
        /// </summary>
        public Task<long> Size => handler.Size.Value;

        /// <summary>
        /// Returns false instead of throwing on failure, and always false for the object model
        /// handler; check HasSupport(CopyToStream) first to tell these apart.
        /// </summary>
        public Task<bool> CopyToAsync(Stream stream) => handler.CopyToAsync(stream);

        public bool HasSupport(FeatureSupported feature)
        {
            switch (feature)
            {
                case FeatureSupported.CopyToStream:
                    // Matches the handlers: only RestHandler has a CopyToAsync that does real
                    // work.
                    return context.ApiHandlerType == WebApiHandlerType.Rest;
                default:
                    return false;
            }
        }

        #region Handlers

        /// <summary>
        /// Shared state for both handlers; Name and Url stay null until LoadProperties runs.
        /// </summary>
        private abstract class BaseHandler
        {
            protected internal string Name;
            protected internal string Url;
            protected internal readonly AsyncLazy<long> Size;
            protected readonly SPAttachmentCache cache;
            protected readonly SPClaimsContext context;

            internal BaseHandler(SPAttachmentCache cache)
            {
                this.cache = cache;
                this.context = cache.context;

                // The size request is not sent at load time but wrapped so it is started through
                // Size.Value when a caller asks for it.
                Size = new AsyncLazy<long>(() => GetSizeAsync(), LazyThreadSafetyMode.PublicationOnly);
            }

            protected abstract Task<long> GetSizeAsync();
            protected internal abstract Task<bool> CopyToAsync(Stream stream);
        }

        private interface IHandler<T> where T : class
        {
            void LoadProperties(T document);
        }

        /// <summary>
        /// For REST API access
        /// </summary>
        private sealed class RestHandler : BaseHandler, IHandler<XPathNavigator>
        {
            private string localPath = string.Empty;

            internal RestHandler(SPAttachmentCache cache) : base(cache) { }

            /// <summary>
            /// Name comes from FileName, and Url is built separately from ServerRelativeUrl against
            /// the parent web.
            /// </summary>
            public void LoadProperties(XPathNavigator navigator)
            {
                // NOTE: Unencoded URL can contains % symbol that break the parsing,
                //       therefore use FileName and build a local URL for discovery
#pragma warning disable S4036 // Security-sensitive functions should be used safely
                Name = navigator.SelectSingleNode("d:FileName", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
#pragma warning restore S4036 // Security-sensitive functions should be used safely

                localPath =
#pragma warning disable S4036 // Security-sensitive functions should be used safely
                    navigator.SelectSingleNode("d:ServerRelativeUrl", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
#pragma warning restore S4036 // Security-sensitive functions should be used safely

                Url = new Uri(new Uri(cache.parentWeb.Url), localPath).AbsoluteUri;
}


            /// <summary>
            /// A result of 0 can mean an empty file, a reply that could not be parsed (logged as a
            /// warning) or a failed request (logged as an error); no exception leaves this method.
            /// </summary>
            protected override async Task<long> GetSizeAsync()
            {
                long size = 0L;

                try
                {
                    var encodedLocalPath = localPath.EncodeServerRelativeUrl();

                    string url = string.Empty;

                    // Lists that support ServerRelativePath use the decodedurl form; the others
                    // fall back to GetFileByServerRelativeUrl, both passing the encoded, quoted
                    // path through the @v alias.
                    if (cache.parentList.HasSupport(SPListCache.FeatureSupported.ServerRelativePath))
                    {
                        url = string.Format("{0}/_api/Web/GetFileByServerRelativePath(decodedurl=@v)/length?@v={1}",
                                    cache.parentWeb.Url.TrimEnd('/'),
                                    encodedLocalPath.Quoted());
                    }
                    else
                    {
                        url = string.Format("{0}/_api/web/GetFileByServerRelativeUrl(@v)/length?@v={1}",
                                    cache.parentWeb.Url.TrimEnd('/'),
                                    encodedLocalPath.Quoted());
                    }

                    XPathDocument xml = await context.GetDocumentAsyncWithRetry(url).ConfigureAwait(false);
                    XPathNavigator navigator = xml?.CreateNavigator();

                    string value = navigator?.SelectSingleNode("d:Length", SPClaimsContext.DefaultNamespaces)?.ValueOrEmpty();
                    // A missing Length node gives a null value, which TryParse rejects, so that
                    // case lands here as well.
                    if (!long.TryParse(value, out size))
                    {
                        size = 0L;
                        LogManager.Instance.WriteWarning(Guid.Empty,
                                                         nameof(SPAttachmentCache) + "." + nameof(RestHandler),
                                                         nameof(GetSizeAsync),
                                                         "Parsing", cache.parentItem.ItemUrl, localPath);
                    }
                }
                catch (Exception ex)
                {
                    LogManager.Instance.WriteError(Guid.Empty,
                                                   nameof(SPAttachmentCache) + "." + nameof(RestHandler),
                                                   nameof(GetSizeAsync),
                                                   cache.parentItem.ItemUrl, localPath, ex.Message);
                }

                return size;
            }

            /// <summary>
            /// The body is written into the caller's stream at its current position; the stream is
            /// neither rewound nor disposed here.
            /// </summary>
            protected internal override async Task<bool> CopyToAsync(Stream stream)
            {
                bool success = false;
                // Declared outside the try so the catch block can still log which attachment
                // failed.
                string attachmentName = string.Empty;
                string attachmentUrl = string.Empty;

                try
                {
                    var itemId = cache.parentItem.ID;
                    var parentList = cache.parentItem.ContainingList;
                    attachmentName = cache.Name;
                    attachmentUrl = cache.Url;


                    var encodedAttachmentName = attachmentName.EncodeServerRelativeUrl();

                    // The file is addressed by list GUID, item ID and file name, so this request
                    // does not depend on the Url built in LoadProperties.
                    string url = string.Format("{0}/_api/web/lists(guid'{1}')/items({2})/attachmentfiles(@v)/$value?@v={3}",
                                    parentList.ParentWebUrl.TrimEnd('/'),
                                    parentList.ID,
                                    itemId,
                                    encodedAttachmentName.Quoted());

                    using (HttpResponseMessage response = await context.GetAsync(url).ConfigureAwait(false))
                    {
                        if (response == null)
                        {
                            LogManager.Instance.WriteError(Guid.Empty,
                                                           nameof(SPAttachmentCache) + "." + nameof(RestHandler),
                                                           nameof(CopyToAsync),
                                                           attachmentName, "Response is NULL", url);
                        }
                        else if (response.IsSuccessStatusCode)
                        {
                            await response.Content.CopyToAsync(stream).ConfigureAwait(false);
                            // Only set after the whole body was copied; an exception during the
                            // copy goes to the catch and returns false, and the stream may already
                            // hold part of the data.
                            success = true;
                        }
                        else
                        {
                            LogManager.Instance.WriteError(Guid.Empty,
                                                           nameof(SPAttachmentCache) + "." + nameof(RestHandler),
                                                           nameof(CopyToAsync),
                                                           attachmentName, response.ReasonPhrase, url);
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogManager.Instance.WriteError(Guid.Empty,
                                                   nameof(SPAttachmentCache) + "." + nameof(RestHandler),
                                                   nameof(CopyToAsync),
                                                   attachmentName, ex.Message, attachmentUrl);
                }


                return success;
            }
        }

        /// <summary>
        /// For SharePoint Client Object Model
        /// </summary>
        private sealed class OMHandler : BaseHandler, IHandler<XmlElement>
        {
            internal OMHandler(SPAttachmentCache cache) : base(cache) { }

            public void LoadProperties(XmlElement document)
            {
                // The element's inner text is taken as the attachment URL as it stands; it is not
                // made absolute.
                Url = document.InnerText;
                int index = Url.LastIndexOf('/') + 1;
                // Takes the text after the last slash, so ".../Attachments/5/report.pdf" gives
                // "report.pdf"; with no slash, -1 + 1 = 0 keeps the whole string.
                Name = Url.Substring(index);
            }

            /// <summary>
            /// One completed task holding 0, shared by every instance, since this API gives no
            /// size.
            /// </summary>
            private static readonly Task<long> NotSupportedTask = Task.FromResult<long>(0L);

            protected override Task<long> GetSizeAsync()
            {
                return NotSupportedTask;
            }

            protected internal override Task<bool> CopyToAsync(Stream stream)
            {
                return Task.FromResult<bool>(false);
            }
        }
        #endregion
    }
}
