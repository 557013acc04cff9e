/*
 * Represents one version of a SharePoint list item and exposes its metadata and, over REST, its
 * file content. The private constructor picks a handler from the context's ApiHandlerType: Rest
 * gets RestHandler and every other value gets SoapHandler. Every public property reads a field
 * that the handler fills. The internal constructors must set the containing item and list before
 * loading, because loading reads ContainingList.ParentWeb.Url. Parse failures are logged and
 * swallowed, so any field not reached before the failure keeps its default.
 */
using System;
using System.IO;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core
{
    public class SPItemVersionCache
    {
        private readonly XPathNavigator _propertyNavigator;
        private readonly SPItemCache _containingItem;
        private readonly SPClaimsContext _parentContext;
        private readonly SPListCache _containingList;
        private readonly HandlerBase _handler;

        public enum FeatureSupported
        {
            CopyToStream,
        }

        /// <summary>
        /// True only for CopyToStream under a REST context, matching the handler split:
        /// SoapHandler.CopyToAsync always completes with false.
        /// </summary>
        public Boolean HasSupport(FeatureSupported feature)
        {
            if (feature == FeatureSupported.CopyToStream)
            {
                if (Context.ApiHandlerType == WebApiHandlerType.Rest)
                {
                    return true;
                }
            }

            return false;          
        }

        public string Created
        {
            get { return _handler.Created; }
        }

        /// <summary>
        /// Backed by the handler's Editor field, which MountAsync and the SOAP loader set but the
        /// REST loader does not.
        /// </summary>
        public string CreatedBy
        {
            get { return _handler.Editor; }
        }

        public string VersionUrl
        {
            get { return _handler.VersionUrl; }
        }

        public string VersionString
        {
            get { return _handler.VersionString; }
        }

        public long Size
        {
            get { return _handler.Size; }
        }

        /// <summary>
        /// Only the SOAP loader sets this, so it stays false for versions built through MountAsync
        /// or the REST loader.
        /// </summary>
        public bool IsLatestVersion
        {
            get { return _handler.IsLatestVersion; }
        }

        /// <summary>
        /// Derived by SPItemCache.GetUIVersion from VersionString. CopyToAsync also places it into
        /// the REST versions(...) path.
        /// </summary>
        public double ID
        {
            get { return _handler.ID; }
        }

        public SPListCache ContainingList
        {
            get { return _containingList; }
        }

        public SPItemCache ContainingItem
        {
            get { return _containingItem; }
        }

        public SPClaimsContext Context
        {
            get {  return _parentContext; }
        }

        /// <summary>
        /// Runs synchronously and returns nothing. The handler fills the version fields from a
        /// list-item result row.
        /// </summary>
        public void MountAsync(System.Xml.XmlElement resultElement, System.Xml.XmlNodeList versionUrlNode)
        {
            _handler.MountAsync(resultElement, versionUrlNode);
        }

        public Task<bool> CopyToAsync(Stream stream)
        {
            return _handler.CopyToAsync(stream);
        }

        /// <summary>
        /// _parentContext is assigned before the switch because HandlerBase's constructor copies it
        /// from this instance.
        /// </summary>
        private SPItemVersionCache(SPClaimsContext context)
        {
            _parentContext = context;
            switch (_parentContext.ApiHandlerType)
            {
                case WebApiHandlerType.Rest:
                    _handler = new RestHandler(this);
                    break;
                default:
                    _handler = new SoapHandler(this);
                    break;
            }
        }

        /// <summary>
        /// Runs the base constructor first for the handler, then sets item and list, then mounts.
        /// MountAsync reads ContainingList to build VersionUrl.
        /// </summary>
        internal SPItemVersionCache(SPItemCache parent, SPListCache containingList, XmlElement resultElement, XmlNodeList versionUrlNode)
            : this(parent.Context)
        {
            _containingItem = parent;
            _containingList = containingList;
            MountAsync(resultElement, versionUrlNode);         
        }

        /// <summary>
        /// Expects a REST context: the as-cast yields a loader only when the handler is a
        /// RestHandler.
        /// </summary>
        internal SPItemVersionCache(SPItemCache parent, SPListCache parentList, XPathNavigator propertyNavigator)
            : this(parent.Context)
        {
            _containingItem = parent;
            _containingList = parentList;
            _propertyNavigator = propertyNavigator;
            (_handler as IPropertyLoader<XPathNavigator>).LoadProperties(propertyNavigator);
        }

        /// <summary>
        /// Expects a non-REST context: only SoapHandler implements
        /// IPropertyLoader&lt;XmlElement&gt;.
        /// </summary>
        internal SPItemVersionCache(SPItemCache parent, SPListCache parentList, XmlElement propertyElement)
            : this(parent.Context)
        {
            _containingItem = parent;
            _containingList = parentList;
            (_handler as IPropertyLoader<XmlElement>).LoadProperties(propertyElement);
        }

        /// <summary>
        /// Each handler implements this for the one input shape it parses, and the outer
        /// constructors choose the loader by type argument.
        /// </summary>
        private interface IPropertyLoader<T> where T : class
        {
            void LoadProperties(T document);
        }

        /// <summary>
        /// Holds the parsed version fields. They are internal protected so the outer class's
        /// properties can read them directly.
        /// </summary>
        private abstract class HandlerBase
        {
            protected readonly SPItemVersionCache _parent;
            protected readonly SPClaimsContext _parentContext;
            internal protected string Editor;
            internal protected string Created;
            internal protected long Size;
            internal protected string VersionUrl;
            internal protected bool IsLatestVersion;
            internal protected string VersionString;
            internal protected double ID;

            protected HandlerBase(SPItemVersionCache parent)
            {
                this._parent = parent;
                this._parentContext = parent._parentContext;
            }

            /// <summary>
            /// Reads version label, modified time and editor from the row's attributes. VersionUrl
            /// comes from the first node in versionUrlNode only. An exception logs its message and
            /// stops parsing, keeping fields already set.
            /// </summary>
            internal virtual void MountAsync(XmlElement resultElement, XmlNodeList versionUrlNode)
            {
                try
                {
                    ConsoleTrace.DoOperation(() => ConsoleTrace.ErrorTrace.WriteLine(Guid.Empty, "SPItemVersionCache.HandlerBase", "MountAsync", new[] { resultElement.OuterXml }));

                    // Null-conditional reads leave a missing attribute as null instead of
                    // throwing. The FileRef read below has no such guard, so a missing FileRef
                    // lands in the catch.
                    VersionString = resultElement.Attributes["_UIVersionString"]?.Value;
                    ID = SPItemCache.GetUIVersion(VersionString);
                    Created = resultElement.Attributes["Modified"]?.Value;
                    Editor = resultElement.Attributes["Editor"]?.Value.GetTag();


                    // The break keeps only the first element. An empty node list leaves VersionUrl
                    // null.
                    foreach (XmlElement versionUrlNode1 in versionUrlNode)
                    {

                        ConsoleTrace.DoOperation(() => ConsoleTrace.ErrorTrace.WriteLine(Guid.Empty, "SPItemVersionCache.HandlerBase", "MountAsync", new[] { versionUrlNode1.OuterXml }));

                        string versionUrl = versionUrlNode1.Attributes["FileRef"].Value;

                        // Joined without adding a separator, unlike the REST loader, so FileRef
                        // must supply its own leading slash.
                        this.VersionUrl = _parent.ContainingList.ParentWeb.Url + versionUrl;

                        break;
                    }

                }
                catch (Exception ex)
                {
                    ConsoleTrace.ErrorTrace.WriteError(Guid.Empty, "SPItemVersionCache.HandlerBase", "MountAsync", new[] { ex.Message });
                }
            }
            protected internal abstract Task<bool> CopyToAsync(Stream stream);
        }

        private sealed class SoapHandler : HandlerBase, IPropertyLoader<XmlElement>
        {
            internal SoapHandler(SPItemVersionCache parent)
                : base(parent)
            {

            }

            public void LoadProperties(XmlElement versionNode)
            {
                try
                {
                    var versionString = versionNode.Attributes["version"].Value;
                    // Replace strips every "@", not just the leading one, while StartsWith below
                    // tests the raw value.
                    VersionString = versionString.Replace("@", "");
                    IsLatestVersion = versionString.StartsWith("@");
                    ID = SPItemCache.GetUIVersion(VersionString);
                    VersionUrl = versionNode.Attributes["url"].Value;
                    if (!long.TryParse(versionNode.Attributes["size"].Value, out Size))
                    {
                        Size = 0;
                    }

                    // Created prefers createdRaw, then created. If neither exists it uses the
                    // current UTC time formatted by the current culture.
                    if (versionNode.HasAttribute("createdRaw"))
                    {
                        this.Created = versionNode.Attributes["createdRaw"].Value;
                    }
                    else if (versionNode.HasAttribute("created"))
                    {
                        this.Created = versionNode.Attributes["created"].Value;
                    }
                    else //Fall back to this date if unable to read version created
                    {
                        this.Created = DateTime.UtcNow.ToString();
                    }

                    if (versionNode.HasAttribute("createdBy"))
                    {
                        this.Editor = versionNode.Attributes["createdBy"].Value;
                    }
                    
                    
                }
                catch (Exception ex)
                {
                    ConsoleTrace.ErrorTrace.WriteError(Guid.Empty, "SPItemVersionCache.SoapHandler", "LoadProperties", new[] { ex.Message });
                }
            }
            /// <summary>
            /// SOAP has no content download here, so this is an already-completed task with false.
            /// </summary>
            protected internal override Task<bool> CopyToAsync(Stream stream)
            {
                return Task.FromResult(false);
            }
        }

        private sealed class RestHandler : HandlerBase, IPropertyLoader<XPathNavigator>
        {
            internal RestHandler(SPItemVersionCache parent)
                : base(parent)
            {

            }

            /// <summary>
            /// Reads OData d: elements through SPClaimsContext.DefaultNamespaces. A missing element
            /// makes the null-conditional give null. A missing d:Url therefore leaves VersionUrl as
            /// the web URL plus a trailing "/". A missing or non-numeric d:Length gives Size 0.
            /// </summary>
            public void LoadProperties(XPathNavigator propertyNavigator)
            {
                try
                {
                    var url = propertyNavigator.SelectSingleNode("d:Url", SPClaimsContext.DefaultNamespaces)?.GetNodeValueOrEmpty();
                    // Adds a "/" between web URL and relative path, unlike MountAsync.
                    VersionUrl = _parent.ContainingList.ParentWeb.Url + "/" + url;                    
                    VersionString = propertyNavigator.SelectSingleNode("d:VersionLabel", SPClaimsContext.DefaultNamespaces)?.GetNodeValueOrEmpty();
                    if (!long.TryParse(propertyNavigator.SelectSingleNode("d:Length", SPClaimsContext.DefaultNamespaces)?.GetNodeValueOrEmpty(), out Size))
                    {
                        Size = 0;
                    }
                    Created = propertyNavigator.SelectSingleNode("d:Created", SPClaimsContext.DefaultNamespaces)?.GetNodeValueOrEmpty();
                    ID = SPItemCache.GetUIVersion(VersionString);
                }
                catch (Exception ex)
                {
                    ConsoleTrace.ErrorTrace.WriteError(Guid.Empty, "SPItemVersionCache.RestHandler", "LoadProperties", new[] { ex.Message });
                }
            }

            /// <summary>
            /// Downloads the version's file bytes into the caller's stream, which is neither
            /// disposed nor rewound here. The result is true only when the response is successful
            /// and the copy finishes. A null response, a non-success status or an exception is
            /// logged with the item URL and version ID and yields false.
            /// </summary>
            protected internal override async Task<bool> CopyToAsync(Stream stream)
            {
                bool success = false;
                string infoRequestUrl = string.Empty;
                double verID = 0;
                try
                {
                    SPListCache list = _parent.ContainingList;
                    SPItemCache item = _parent.ContainingItem;                    
                    string itemID = item.ID;
                    infoRequestUrl = item.ItemUrl;
                    verID = _parent.ID;
                    // TrimEnd('/') keeps the web URL from producing "//_api". The list GUID, item
                    // ID and version ID are placed into the REST path, with verID formatted as a
                    // double.
                    var requestUrl = string.Format(@"{0}/_api/web/lists(guid'{1}')/items({2})/versions({3})/fileversion/$value", list.ParentWebUrl.TrimEnd('/'), list.ID, itemID, verID);                    
                    HttpResponseMessage response = null;
                    response = await _parentContext.GetAsync(requestUrl).ConfigureAwait(false);
                    {
                        if (response != null)
                        {
                            try
                            {
                                if (response.IsSuccessStatusCode)
                                {
                                    // success is set only after the copy finishes. A copy that
                                    // throws partway can leave partial data in the stream while
                                    // returning false.
                                    await response.Content.CopyToAsync(stream).ConfigureAwait(false);
                                    success = true;
                                }
                                else
                                {                                    
                                    ConsoleTrace.ErrorTrace.WriteError(Guid.Empty, "SPItemVersionCache.RestHandler", "CopyToAsync", new[] { infoRequestUrl, $"{verID}", response.ReasonPhrase, requestUrl });
                                }
                            }
                            finally
                            {
                                // The response is disposed in finally so it is released whether
                                // the copy succeeds, the status fails or the copy throws.
                                if (response != null) response.Dispose();
                            }
                        }
                        else
                        {                            
                            ConsoleTrace.ErrorTrace.WriteError(Guid.Empty, "SPItemVersionCache.RestHandler", "CopyToAsync", new[] { infoRequestUrl, $"{verID}", "Response is NULL", requestUrl });
                        }
                    }
                }
                catch (Exception ex)
                {
                    ConsoleTrace.ErrorTrace.WriteError(Guid.Empty, "SPItemVersionCache.RestHandler", "CopyToAsync", new[] { infoRequestUrl, $"{verID}", ex.Message });
                }
                return success;
            }

        }
    }
}
