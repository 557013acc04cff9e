/*
 * Represents one stored version of a document and hands loading and downloading to a reader chosen
 * by the client's API handler type. The private constructor creates a RestVersionReader when the
 * handler type is Rest and an SPFileVersionWebApiHandler otherwise. The internal constructors then
 * fill that reader from an XML element, an XPath navigator, or an element plus attachment nodes.
 * All version values live in the reader, and the public properties read them straight through.
 * CopyToStreamAsync can only download through the Rest reader when the version family is at least
 * Officev2016.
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
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    /// <summary>
    /// Class for managing File Version.
    /// </summary>
    public class FileVersion
    {
        #region Private Fields

        /// <summary>
        /// Set only by the XPathNavigator constructor; the other constructors leave it null.
        /// </summary>
        private readonly XPathNavigator _propertyNavigator;
        private readonly DocumentConnector _spFile;
        private readonly SharePointClient _webApi;
        private readonly ContentScanner _spListItems;
        /// <summary>
        /// Holds every parsed value and performs the download; chosen once in the private
        /// constructor and never replaced.
        /// </summary>
        private readonly VersionReader _webApiHandler;

        #endregion

        #region Public Enums

        public enum FeatureSupported
        {
            CopyToStream
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Every other constructor chains here, so the reader exists before any loading runs;
        /// _webApi is assigned before the switch because the reader's constructor copies it from
        /// this instance.
        /// </summary>
        private FileVersion(SharePointClient webApi)
        {
            _webApi = webApi;

            switch (_webApi.ApiHandlerType2)
            {
                case WebApiHandlerType.Rest:
                    _webApiHandler = new RestVersionReader(this);
                    break;

                default:
                    _webApiHandler = new SPFileVersionWebApiHandler(this);
                    break;
            }
        }

        /// <summary>
        /// Loads at once through LoadFromElement, which is defined on the shared base reader and so
        /// works with either reader.
        /// </summary>
        internal FileVersion(DocumentConnector spFile, ContentScanner spListItems, XmlElement propertyNode, XmlNodeList attachNodeList)
            : this(spFile.Client)
        {
            _spFile = spFile;
            _spListItems = spListItems;

            LoadFromElement(propertyNode, attachNodeList);
        }

        internal FileVersion(DocumentConnector spFile, ContentScanner spListItems, XPathNavigator propertyNavigator)
            : this(spFile.Client)
        {
            _spFile = spFile;
            _spListItems = spListItems;
            _propertyNavigator = propertyNavigator;

            // Only RestVersionReader implements the XPathNavigator loader, so this cast matches
            // when the client's handler type is Rest.
            IVersionLoader<XPathNavigator> loader = _webApiHandler as IVersionLoader<XPathNavigator>;
            loader.LoadProperties(propertyNavigator);
        }

        internal FileVersion(DocumentConnector spFile, ContentScanner spListItems, XmlElement propertyNode)
            : this(spFile.Client)
        {
            _spFile = spFile;
            _spListItems = spListItems;

            // Only SPFileVersionWebApiHandler implements the XmlElement loader, which matches any
            // handler type other than Rest.
            IVersionLoader<XmlElement> loader = _webApiHandler as IVersionLoader<XmlElement>;
            loader.LoadProperties(propertyNode);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// CopyToStream is reported only when both conditions checked by
        /// RestVersionReader.CopyToAsync hold; any other enum value returns false.
        /// </summary>
        public bool SupportsFeature(FeatureSupported feature)
        {
            switch (feature)
            {
                case FeatureSupported.CopyToStream:
                    return _webApi.ApiHandlerType2 == WebApiHandlerType.Rest && _webApi.VersionFamily >= SPTargetVersion.Officev2016;
            }

            return false;
        }

        #endregion

        #region Properties

        /// <summary>
        /// These properties read the reader's fields live, so they return null, 0 or false until a
        /// load sets them, and a load that throws partway keeps whatever it had already set.
        /// </summary>
        public string Modified => _webApiHandler.modified;

        public string Author => _webApiHandler.author;

        public string Url => _webApiHandler.url;

        public string VersionLabel => _webApiHandler.versionLabel;

        public long Size => _webApiHandler.size;

        /// <summary>
        /// Only SPFileVersionWebApiHandler sets isCurrent; with the Rest reader it stays false.
        /// </summary>
        public bool IsCurrent => _webApiHandler.isCurrent;

        public double VersionNumber => _webApiHandler.versionNumber;

        public ContentScanner Endpoint => _spListItems;

        public DocumentConnector Context => _spFile;

        public SharePointClient ServiceHandler => _webApi;

        #endregion

        #region Methods

        /// <summary>
        /// Public and repeatable: each call overwrites the fields it reaches, using the base reader
        /// logic shared by both readers.
        /// </summary>
        public void LoadFromElement(XmlElement propertyNode, XmlNodeList attachNodeList)
        {
            _webApiHandler.LoadFromElement(propertyNode, attachNodeList);
        }

        /// <summary>
        /// With the non-Rest reader this completes with false and never touches the stream.
        /// </summary>
        public Task<bool> CopyToStreamAsync(Stream stream)
        {
            return _webApiHandler.CopyToAsync(stream);
        }

        #endregion

        /// <summary>
        /// Lets each reader accept its own input type; the constructors pick the right one by cast.
        /// </summary>
        private interface IVersionLoader<T> where T : class
        {
            void LoadProperties(T document);
        }

        /// <summary>
        /// Its fields are protected internal so that FileVersion's properties can read them
        /// directly, without accessors.
        /// </summary>
        private abstract class VersionReader
        {
            #region Protected Fields

            protected readonly FileVersion owner;
            protected readonly SharePointClient handler;

            #endregion

            #region Protected Internal Fields

            protected internal string author;
            protected internal string modified;
            protected internal long size;
            protected internal string url;
            protected internal bool isCurrent;
            protected internal string versionLabel;
            protected internal double versionNumber;

            #endregion

            #region Constructors

            protected VersionReader(FileVersion fileVersion)
            {
                owner = fileVersion;
                handler = fileVersion._webApi;
            }

            #endregion

            #region Protected Internal Methods

            protected internal abstract Task<bool> CopyToAsync(Stream stream);

            /// <summary>
            /// Reads label, modified time and author from the element, then the URL from the first
            /// attachment. Any exception is logged and swallowed, leaving the fields set before it.
            /// A null attachNodeList therefore throws only after the first three fields are set.
            /// </summary>
            internal virtual void LoadFromElement(XmlElement propertyNode, XmlNodeList attachNodeList)
            {
                try
                {
                    LogHost.Trace(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.esr(), ResourceStrings.ejo(), new[] { propertyNode.OuterXml }));

                    versionLabel = propertyNode.Attributes[ResourceStrings.eps()]?.Value;
                    // A missing label attribute gives null, which is passed to ParseVersion
                    // unchanged.
                    versionNumber = DocumentConnector.ParseVersion(versionLabel);
                    modified = propertyNode.Attributes[ResourceStrings.epr()]?.Value;

                    XmlAttribute authorAttribute = propertyNode.Attributes[ResourceStrings.epv()];
                    // Keeps only the part of the author value before a separator; a missing
                    // attribute gives null.
                    author = authorAttribute == null ? null : StringExtensions.BeforeSeparator(authorAttribute.Value);

                    // The loop breaks after its first element, so only the first attachment
                    // counts, and an empty list leaves url unchanged.
                    foreach (XmlElement attachNode in attachNodeList)
                    {
                        LogHost.Trace(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.esr(), ResourceStrings.ejo(), new[] { attachNode.OuterXml }));

                        // If the attribute is missing, the indexer yields null and .Value throws,
                        // which ends up in the catch below.
                        string urlValue = attachNode.Attributes[ResourceStrings.eoq()].Value;

                        // The base URL and the relative value are joined with no separator added.
                        url = owner.Endpoint.ApiHandler.BaseUrl + urlValue;
                        break;
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.esr(), ResourceStrings.ejo(), new[] { exception.Message });
                }
            }

            #endregion
        }

        private sealed class RestVersionReader : VersionReader, IVersionLoader<XPathNavigator>
        {
            #region Constructors

            internal RestVersionReader(FileVersion fileVersion) : base(fileVersion)
            {
            }

            #endregion

            #region Public Methods

            public void LoadProperties(XPathNavigator propertyNavigator)
            {
                try
                {
                    // When the id node is missing, id is null and the URL ends with the fixed
                    // segment alone.
                    XPathNavigator idNavigator = propertyNavigator.SelectSingleNode(ResourceStrings.fcg(), SharePointClient.DefaultNamespaces);

                    string id = NodeValue(idNavigator);

                    url = owner.Endpoint.ApiHandler.BaseUrl + ResourceStrings.eav() + id;

                    versionLabel = NodeValue(propertyNavigator.SelectSingleNode(ResourceStrings.fjw(), SharePointClient.DefaultNamespaces));

                    // Falls back to a second node when the first is missing or empty; an
                    // unparsable or absent value gives size 0.
                    string sizeValue = NodeValue(propertyNavigator.SelectSingleNode(ResourceStrings.evn(), SharePointClient.DefaultNamespaces));

                    if (string.IsNullOrEmpty(sizeValue))
                        sizeValue = NodeValue(propertyNavigator.SelectSingleNode(ResourceStrings.fjx(), SharePointClient.DefaultNamespaces));

                    if (!long.TryParse(sizeValue, out size))
                        size = 0;

                    modified = NodeValue(propertyNavigator.SelectSingleNode(ResourceStrings.fjy(), SharePointClient.DefaultNamespaces));

                    // Parsed last, from the label just read; CopyToAsync later puts this number
                    // into the request path.
                    versionNumber = DocumentConnector.ParseVersion(versionLabel);
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eso(), ResourceStrings.eun(), new[] { exception.Message });
                }
            }

            /// <summary>
            /// Returns true only after a success status and a completed copy. Below Officev2016 it
            /// returns false without a request. A null response, a failing status or an exception
            /// is logged and returns false. fileName and versionValue are declared outside the try
            /// so the catch can log them.
            /// </summary>
            protected internal override async Task<bool> CopyToAsync(Stream stream)
            {
                bool downloadStatus = false;
                string fileName = string.Empty;
                double versionValue = 0d;

                try
                {
                    ContentScanner endpoint = owner.Endpoint;
                    DocumentConnector context = owner.Context;

                    string itemId = context.ItemId;

                    fileName = context.FileName;
                    versionValue = owner.VersionNumber;

                    if (handler.VersionFamily < SPTargetVersion.Officev2016)
                    {
                        return false;
                    }

                    // Arguments are the endpoint title with all trailing slashes removed (for
                    // example "Docs//" becomes "Docs"), the endpoint id, the item id and the
                    // version number.
                    string restApi = string.Format(ResourceStrings.esn(), endpoint.Title.TrimEnd('/'), endpoint.Id, itemId, versionValue);

                    // ResponseHeadersRead asks for the response as soon as its headers arrive, so
                    // the body can be streamed into the target rather than buffered whole first.
                    var responseMessage = await handler.SendRequestAsync(restApi, HttpCompletionOption.ResponseHeadersRead, CancellationToken.None);

                    if (responseMessage == null)
                    {
                        LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eso(), ResourceStrings.esp(), new[] { fileName, string.Format(ResourceStrings.ehs(), versionValue), ResourceStrings.esq(), restApi });
                    }
                    else
                    {
                        // The response is disposed whether the copy succeeds or only the error is
                        // logged.
                        using (responseMessage)
                        {
                            if (responseMessage.IsSuccessStatusCode)
                            {
                                // The caller's stream is written from its current position and is
                                // not disposed here.
                                await responseMessage.Content.CopyToAsync(stream);

                                downloadStatus = true;
                            }
                            else
                            {
                                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eso(), ResourceStrings.esp(), new[] { fileName, string.Format(ResourceStrings.ehs(), versionValue), responseMessage.ReasonPhrase, restApi });
                            }
                        }
                    }
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.eso(), ResourceStrings.esp(), new[] { fileName, string.Format(ResourceStrings.ehs(), versionValue), exception.Message });
                }

                return downloadStatus;
            }

            #endregion

            #region Helper Methods

            /// <summary>
            /// Returns null for a missing node, which keeps a missing node apart from one whose
            /// value is empty.
            /// </summary>
            private static string NodeValue(XPathNavigator node)
            {
                return node == null ? null : XPathExtensions.GetValueOrEmpty(node);
            }

            #endregion
        }

        /// <summary>
        /// Reads a version from attributes of a version element; it has no download support.
        /// </summary>
        private sealed class SPFileVersionWebApiHandler : VersionReader, IVersionLoader<XmlElement>
        {
            #region Constructors

            internal SPFileVersionWebApiHandler(FileVersion fileVersion)
                : base(fileVersion)
            {
            }

            #endregion

            #region Public Methods

            public void LoadProperties(XmlElement versionNode)
            {
                try
                {
                    // This attribute is required: if it is missing, .Value throws before any field
                    // is set, and the catch logs it.
                    string versionIdValue = versionNode.Attributes[ResourceStrings.fjp()].Value;

                    // Replace strips every occurrence of the marker, while isCurrent checks only
                    // whether the id starts with it.
                    versionLabel = versionIdValue.Replace(ResourceStrings.fjq(), "");

                    isCurrent = versionIdValue.StartsWith(ResourceStrings.fjq());
                    versionNumber = DocumentConnector.ParseVersion(versionLabel);
                    url = versionNode.Attributes[ResourceStrings.fjr()].Value;

                    string sizeValue = versionNode.Attributes[ResourceStrings.fjs()].Value;

                    if (!long.TryParse(sizeValue, out size))
                        size = 0;

                    // Prefers the first date attribute, then the second, and otherwise the current
                    // UTC time, formatted with the current culture's default format.
                    if (versionNode.HasAttribute(ResourceStrings.fjt()))
                    {
                        modified = versionNode.Attributes[ResourceStrings.fjt()].Value;
                    }
                    else if (versionNode.HasAttribute(ResourceStrings.fxn()))
                    {
                        modified = versionNode.Attributes[ResourceStrings.fxn()].Value;
                    }
                    else
                        modified = DateTime.UtcNow.ToString();

                    // Without this attribute, author keeps its default of null.
                    if (versionNode.HasAttribute(ResourceStrings.fju()))
                        author = versionNode.Attributes[ResourceStrings.fju()].Value;
                }
                catch (Exception exception)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.fjv(), ResourceStrings.eun(), new[] { exception.Message });
                }
            }

            /// <summary>
            /// Completes synchronously with false, which matches SupportsFeature for non-Rest
            /// handlers.
            /// </summary>
            protected internal override Task<bool> CopyToAsync(Stream stream)
            {
                return Task.FromResult(false);
            }

            #endregion
        }
    }
}
