/*
 * RemoteFile wraps a file reached through a DocumentConnector and, at construction, picks one of
 * two content strategies based on the client's API handler type. The REST variant reads the name
 * and server-relative URL from an XPath node, fetches the size on demand and streams the bytes
 * over HTTP. The legacy variant takes its name from an XML element's text, reports a size of zero
 * and cannot copy. The public constructors chain to the private one so the content object exists
 * before properties are loaded into it. Size and copy failures are logged and returned as 0 or
 * false rather than thrown.
 */
using System;
using System.IO;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;
using Pelvera.SharePoint.Core.Utilities;

namespace App.Principals {
    /// <summary>
    /// Represents a SharePoint file.
    /// </summary>
    public class RemoteFile {
        private readonly FileContentBase content;
        private readonly SharePointWeb web;
        private readonly ContentScanner scanner;
        private readonly DocumentConnector connector;
        private readonly SharePointClient client;

        /// <summary>
        /// Assigns client before creating the content object, because FileContentBase's constructor
        /// reads owner.client.
        /// </summary>
        private RemoteFile(DocumentConnector connector) {
            client = connector.Client;
            this.connector = connector;
            scanner = connector.Scanner;
            web = connector.Web;
            if (client.ApiHandlerType2 == Pelvera.SharePoint.Core.WebApiHandlerType.Rest) {
                content = new RestFileContent(this);
            } else {
                content = new LegacyFileContent(this);
            }

        }

        internal RemoteFile(DocumentConnector connector, XPathNavigator navigator)
            : this(connector) {
            // The as cast yields an object only for RestFileContent; with a legacy client it is
            // null and the next call throws, so this constructor expects a REST client.
            var loader = content as IPropertyLoader<XPathNavigator>;
            loader.LoadProperties(navigator);
        }

        internal RemoteFile(DocumentConnector connector, XmlElement element)
            : this(connector) {
            // The cast succeeds only for LegacyFileContent, so this constructor expects a non-REST
            // client; a REST client gives null and the call throws.
            var loader = content as IPropertyLoader<XmlElement>;
            loader.LoadProperties(element);
        }

        /// <summary>
        /// Gets the name of the file.
        /// </summary>
        public string Name {
            get {
                return content.name;
            }
        }

        /// <summary>
        /// Gets the URL of the file.
        /// </summary>
        public string Url {
            get {
                return content.url;
            }
        }

        /// <summary>
        /// Gets the size of the file.
        /// </summary>
        public Task<long> Size {
            get {
                // Returns the task held by the lazy wrapper, so repeated reads share one size
                // lookup rather than each starting a new request.
                return content.sizeLazy.Value;
            }
        }

        /// <summary>
        /// Copies the file asynchronously.
        /// </summary>
        public Task<bool> CopyContentAsync(Stream destination) {
            return content.CopyToAsync(destination);
        }

        /// <summary>
        /// Gets the status of features supported this object.
        /// </summary>
        public bool IsFeatureSupported(FeatureSupported feature) {
            // Only CopyToStream is recognized, and it is true only for REST clients, matching the
            // legacy CopyToAsync that always returns false.
            switch (feature) {
                case FeatureSupported.CopyToStream:
                    return client.ApiHandlerType2 == Pelvera.SharePoint.Core.WebApiHandlerType.Rest;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Specifies the features supported this object.
        /// </summary>
        public enum FeatureSupported {
            /// <summary>
            /// Specifies if this object supports copying files to streams.
            /// </summary>
            CopyToStream = 0x00
        }

        /// <summary>
        /// Holds the name and url filled in by the type-specific loader, plus the lazily created
        /// size task built from GetSizeAsync.
        /// </summary>
        private abstract class FileContentBase {
            protected internal string name;
            protected internal string url;
            protected internal readonly LazyTask<long> sizeLazy;

            protected readonly RemoteFile owner;
            protected readonly SharePointClient apiClient;

            protected abstract Task<long> GetSizeAsync();
            protected internal abstract Task<bool> CopyToAsync(Stream stream);

            internal FileContentBase(RemoteFile owner) {
                this.owner = owner;
                apiClient = owner.client;
                sizeLazy = new LazyTask<long>(() => GetSizeAsync(), LazyThreadSafetyMode.PublicationOnly);
            }

        }

        private sealed class RestFileContent : FileContentBase, IPropertyLoader<XPathNavigator> {
            private string serverRelativeUrl = string.Empty;

            public RestFileContent(RemoteFile owner) : base(owner) {
            }

            public void LoadProperties(XPathNavigator navigator) {
                name = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.fpw(), SharePointClient.DefaultNamespaces));
                serverRelativeUrl = XPathExtensions.GetValueOrEmpty(navigator.SelectSingleNode(ResourceStrings.erq(), SharePointClient.DefaultNamespaces));
                // Resolves the server-relative path against the web URL; a path starting with a
                // slash replaces the web URL's whole path and keeps only its scheme and host.
                url = new Uri(new Uri(owner.web.Url), serverRelativeUrl).AbsoluteUri;
            }

            protected override async Task<long> GetSizeAsync() {
                // Starting at 0 means both a parse failure and an exception end in 0, so a
                // zero-byte file and a failed lookup look the same to callers.
                long size = 0L;
                try {
                    string escapedPath = StringExtensions.EscapeUri(serverRelativeUrl);
                    string requestUrl = string.Empty;
                    // The request format depends on whether the scanner supports server-relative
                    // path addressing; both formats get the web URL with trailing slashes removed
                    // and the escaped path.
                    if (owner.scanner.SupportsFeature(ContentScanner.FeatureSupported.ServerRelativePath)) {
                        requestUrl = string.Format(ResourceStrings.eyo(), owner.web.Url.TrimEnd('/'), StringExtensions.FormatEscaped(escapedPath));
                    } else {
                        requestUrl = string.Format(ResourceStrings.eyp(), owner.web.Url.TrimEnd('/'), StringExtensions.FormatEscaped(escapedPath));
                    }

                    XPathDocument document = await apiClient.LoadXmlDocumentAsync(requestUrl, CancellationToken.None);
                    // The null-conditional chain lets a missing document or node reach TryParse as
                    // null; the parse then fails and a warning is logged instead of an exception
                    // being thrown.
                    XPathNavigator navigator = document?.CreateNavigator();
                    XPathNavigator sizeNode = navigator?.SelectSingleNode(ResourceStrings.evn(), SharePointClient.DefaultNamespaces);
                    string sizeText = sizeNode == null ? null : XPathExtensions.GetValueOrEmpty(sizeNode);
                    // TryParse fails on null, empty, non-numeric or out-of-range text, and a
                    // failed parse leaves size at 0.
                    if (!long.TryParse(sizeText, out size)) {
                        size = 0L;
                        LogHost.GetLogger().WriteWarning(Guid.Empty, ResourceStrings.eyn(), ResourceStrings.eyq(), new string[3] { ResourceStrings.eyr(), owner.connector.Name, serverRelativeUrl });
                    }
                } catch (Exception ex) {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eyn(), ResourceStrings.eyq(), new string[3] { owner.connector.Name, serverRelativeUrl, ex.Message });
                }
                return size;
            }

            /// <summary>
            /// The request URL is built from the scanner's title and id, the connector id and the
            /// escaped file name, not from serverRelativeUrl.
            /// </summary>
            protected internal override async Task<bool> CopyToAsync(Stream stream) {
                bool copied = false;
                // Declared outside the try block so the catch handler can still log them if the
                // failure happens before they are set.
                string fileName = string.Empty;
                string fileUrl = string.Empty;
                try {
                    string connectorId = owner.connector.Id;
                    ContentScanner listScanner = owner.connector.Scanner;
                    fileName = owner.Name;
                    fileUrl = owner.Url;
                    string escapedName = StringExtensions.EscapeUri(fileName);
                    string requestUrl = string.Format(ResourceStrings.eym(), listScanner.Title.TrimEnd('/'), listScanner.Id, connectorId, StringExtensions.FormatEscaped(escapedName));
                    // ResponseHeadersRead returns once the headers arrive, so the body streams
                    // into the destination without being buffered whole; using disposes the
                    // response even if the copy throws.
                    using (HttpResponseMessage response = await apiClient.SendRequestAsync(requestUrl, HttpCompletionOption.ResponseHeadersRead, CancellationToken.None)) {
                        if (response == null) {
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eyn(), ResourceStrings.esp(), new string[3] { fileName, ResourceStrings.esq(), requestUrl });
                        } else if (!response.IsSuccessStatusCode) {
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eyn(), ResourceStrings.esp(), new string[3] { fileName, response.ReasonPhrase, requestUrl });
                        } else {
                            await response.Content.CopyToAsync(stream);
                            // Set only after the whole body has been copied, so a copy that fails
                            // partway still returns false even though some bytes may already be in
                            // the stream.
                            copied = true;
                        }
                    }
                } catch (Exception ex) {
                    // Logs fileUrl rather than the request URL, which is scoped inside the try
                    // block.
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eyn(), ResourceStrings.esp(), new string[3] { fileName, ex.Message, fileUrl });
                }
                return copied;
            }
        }

        private sealed class LegacyFileContent : FileContentBase, IPropertyLoader<XmlElement> {
            /// <summary>
            /// One completed task is shared by every legacy file, so reading Size allocates
            /// nothing.
            /// </summary>
            private static readonly Task<long> ZeroSizeTask = Task.FromResult(0L);

            public LegacyFileContent(RemoteFile owner)
                : base(owner) {
            }

            public void LoadProperties(XmlElement document) {
                url = document.InnerText;
                // For "a/b/c.doc" the last slash is at 3, so index is 4 and the name is "c.doc";
                // with no slash LastIndexOf gives -1, index is 0 and the whole text becomes the
                // name.
                int index = url.LastIndexOf('/') + 1;
                name = url.Substring(index);
            }
            protected override Task<long> GetSizeAsync() {
                return ZeroSizeTask;
            }
            protected internal override Task<bool> CopyToAsync(Stream stream) {
                // Always reports failure without writing to the stream, consistent with
                // IsFeatureSupported.
                return Task.FromResult(false);
            }
        }

        /// <summary>
        /// Lets each constructor load properties from the node type its API returns, without the
        /// base class knowing that type.
        /// </summary>
        private interface IPropertyLoader<T> where T : class {
            void LoadProperties(T document);
        }
    }
}
