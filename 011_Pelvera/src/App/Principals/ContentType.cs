/*
 * Wraps one content type record read either from an XPathNavigator or from an XmlElement, and
 * exposes its identity, fields, default documents, parent and allowed types. The private
 * constructor picks a loader strategy from the client's API handler type. The public constructors
 * chain to it, set the parent list or web, and then hand the document to that strategy's
 * LoadProperties. Id and name are filled at construction. Every other property forwards to a Lazy
 * or LazyTask in the strategy, so parsing, field lookups and HTTP calls happen on first read.
 * Parse and network errors are logged and become empty lists, false, null or an empty string
 * rather than exceptions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Threading.Tasks;
using System.Xml.XPath;
using App.Helpers;
using Diagnostics2;

namespace App.Principals
{
    /// <summary>
    /// Represent a Content Type.
    /// </summary>
    public class ContentType
    {
        /// <summary>
        /// Strategy object chosen once in the constructor. Every public property except ParentList
        /// and ParentWeb reads through it, so its concrete type decides both which document format
        /// can be loaded and how each value is computed.
        /// </summary>
        private readonly ContentTypeSource source;
        private readonly SharePointClient client;

        /// <summary>
        /// Static and shared by every instance. The static constructor fills it once and XPath
        /// queries then read it. Queries into the definition XML use this manager, while queries
        /// over the top-level record use SharePointClient.DefaultNamespaces instead.
        /// </summary>
        internal static System.Xml.XmlNamespaceManager DefaultNamespaces
        {
            get;
            private set;
        }

        /// <summary>
        /// Registers three prefix/URI pairs before any instance or static member is used, so the
        /// prefixed XPath expressions in both providers resolve.
        /// </summary>
        static ContentType()
        {
            DefaultNamespaces = new System.Xml.XmlNamespaceManager(new System.Xml.NameTable());
            DefaultNamespaces.AddNamespace(ResourceStrings.dzo(), ResourceStrings.dzp());
            DefaultNamespaces.AddNamespace(ResourceStrings.dzq(), ResourceStrings.dzr());
            DefaultNamespaces.AddNamespace(ResourceStrings.dzs(), ResourceStrings.dzt());
        }

        /// <summary>
        /// Runs first for every public constructor. It only stores the client and picks the
        /// provider, and it loads nothing, so each public constructor must call LoadProperties
        /// afterwards.
        /// </summary>
        private ContentType(SharePointClient clientContext)
        {
            this.client = clientContext;
            // Rest clients get the XPath provider and every other handler type gets the XmlElement
            // provider. A constructor taking an XPathNavigator therefore needs a Rest client.
            // Otherwise its as-cast yields null and the LoadProperties call throws
            // NullReferenceException, and the same applies in reverse for XmlElement.
            if (this.client.ApiHandlerType2 == Pelvera.SharePoint.Core.WebApiHandlerType.Rest)
                this.source = new XPathContentTypeProvider(this);
            else
                this.source = new XmlElementContentTypeProvider(this);
        }

        /// <summary>
        /// Represent a Content Type for Content Type Hub.
        /// </summary>
        /// <param name="parentList">A parent <see cref="ContentScanner" /> instance.</param>
        /// <param name="document">A content in the format of <see cref="XPathNavigator" />.</param>
        internal ContentType(ContentScanner parentList, XPathNavigator document) : this(parentList.Context)
        {
            // Set before loading because the lazy getters later dereference ParentList, for its
            // Fields, ContentTypes, Context and ServerRelativeUrl.
            this.ParentList = parentList;
            // The web is taken from the scanner's ApiHandler, so both parents are known for types
            // built this way. GetParentContentTypeAsync needs both parents.
            this.ParentWeb = parentList.ApiHandler;
            (this.source as IContentTypeLoader<XPathNavigator>).LoadProperties(document);
        }

        /// <summary>
        /// Represents a Content Type for Content Type Hub.
        /// </summary>
        /// <param name="parentList">A parent <see cref="ContentScanner" /> instance.</param>
        /// <param name="document">A content in the format of <see cref="System.Xml.XmlElement" />.</param>
        internal ContentType(ContentScanner parentList, System.Xml.XmlElement document) : this(parentList.Context)
        {
            // Same setup as the XPathNavigator overload; only the loader interface used for the
            // cast differs.
            this.ParentList = parentList;
            this.ParentWeb = parentList.ApiHandler;
            (this.source as IContentTypeLoader<System.Xml.XmlElement>).LoadProperties(document);
        }

        /// <summary>
        /// Represent a Content Type for Content Type content type service.
        /// </summary>
        /// <param name="w">A parent <see cref="SharePointWeb" /> instance.</param>
        /// <param name="document">A content in the format of <see cref="XPathNavigator" />.</param>
        internal ContentType(SharePointWeb w, XPathNavigator document) : this(w.Context)
        {
            // ParentList stays null on this path. Getters that reach ParentList then throw inside
            // their own try blocks, which log the error and return their empty or null fallback.
            this.ParentWeb = w;
            (this.source as IContentTypeLoader<XPathNavigator>).LoadProperties(document);
        }

        /// <summary>
        /// Represent a Content Type for Content Type content type service.
        /// </summary>
        /// <param name="w">A parent <see cref="SharePointWeb" /> instance.</param>
        /// <param name="document">A content in the format of <see cref="System.Xml.XmlElement" />.</param>
        internal ContentType(SharePointWeb w, System.Xml.XmlElement document) : this(w.Context)
        {
            // As in the overload above, only ParentWeb is set and ParentList remains null.
            this.ParentWeb = w;
            (this.source as IContentTypeLoader<System.Xml.XmlElement>).LoadProperties(document);
        }

        /// <summary>
        /// Gets the ProgId for this Content Type.
        /// </summary>
        public string ProgId
        {
            get
            {
                // The first read runs the provider's GetProgId. Later reads return the published
                // value without parsing again.
                return this.source.ProgId.Value;
            }
        }

        /// <summary>
        /// Gets list of <see cref="DefaultDocument" /> for this Content Type.
        /// </summary>
        public IList<DefaultDocument> DefaultDocuments
        {
            get
            {
                // Both providers return a list here, empty when the definition has no documents
                // node or parsing fails.
                return this.source.DefaultDocuments.Value;
            }
        }

        /// <summary>
        /// Gets list of <see cref="FieldDefinition" /> for this Content Type.
        /// </summary>
        public IList<FieldDefinition> SharedFields
        {
            get
            {
                // The first read can block, because both providers wait synchronously on
                // ParentList.Fields.Result while matching field ids.
                return this.source.SharedFields.Value;
            }
        }

        /// <summary>
        /// Gets list of <see cref="FieldReference" /> for this Content Type.
        /// </summary>
        public IList<FieldReference> AssociatedFields
        {
            get
            {
                // The list holds one FieldReference per field-ref node. Every value is kept as the
                // raw attribute string.
                return this.source.AssociatedFields.Value;
            }
        }

        /// <summary>
        /// Gets if the Content Type name that Content Type Syndication Hub will set during enterprise syndication process. If true, this feature is set.
        /// </summary>
        public bool AddSetNameFlag
        {
            get
            {
                // False when the attribute is missing or unparsable. The two providers reach that
                // result differently.
                return this.source.AddSetNameFlag.Value;
            }
        }

        /// <summary>
        /// Gets a <see cref="ContentType" /> that represents the parent ContentType.
        /// </summary>
        public Task<ContentType> ParentContentTypeAsync
        {
            get
            {
                // For the XmlElement provider this yields a completed task with null, because only
                // the XPath provider overrides the parent lookup.
                return this.source.ParentContentType.Value;
            }
        }

        /// <summary>
        /// Gets a list of <see cref="ContentType" /> that represents the Allowed ContentTypes.
        /// </summary>
        public Task<IList<ContentType>> AllowedContentTypesAsync
        {
            get
            {
                // The task result can be null as well as a list: null means no overrides node, a
                // failure, or the XmlElement provider's default.
                return this.source.AllowedContentTypes.Value;
            }
        }

        /// <summary>
        /// Gets a <see cref="String" /> that represents default doucments.
        /// </summary>
        public Task<string> DefaultDocumentsFolderAsync
        {
            get
            {
                // Produces a local folder path after downloading files, or an empty string when
                // setup fails or the provider does not download.
                return this.source.DefaultDocumentsFolder.Value;
            }
        }

        /// <summary>
        /// Gets the ContentTypeID for this Content Type.
        /// </summary>
        public string Id
        {
            get
            {
                // Plain field filled by LoadProperties, not lazy, so it is available right after
                // construction.
                return this.source.Id;
            }
        }

        /// <summary>
        /// Gets the Name for this Content Type.
        /// </summary>
        public string Name2
        {
            get
            {
                // Set by LoadProperties from the record, not from the definition XML.
                // PopulateAllowedContentTypesAsync compares parent names through this value.
                return this.source.Name3;
            }
        }

        /// <summary>
        /// Gets the associated <see cref="T:App.Principals.ContentScanner" /> instance.
        /// </summary>
        public ContentScanner ParentList
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the associated <see cref="SharePointWeb" /> instance.
        /// </summary>
        public SharePointWeb ParentWeb
        {
            get;
            private set;
        }

        /// <summary>
        /// Base for both providers. It owns the lazy wrappers and declares the per-format getters,
        /// which the subclasses implement against their own document representation.
        /// </summary>
        private abstract class ContentTypeSource
        {
            /// <summary>
            /// Back-reference to the owning ContentType, so getters can reach its parents and its
            /// other lazy values.
            /// </summary>
            protected readonly ContentType ContentType;
            protected readonly SharePointClient Context;
            protected internal string Id;
            protected internal string Name3;
            /// <summary>
            /// Only the XPath provider assigns this, so it stays null for the XmlElement provider,
            /// which parses element.OuterXml instead.
            /// </summary>
            protected internal string DefinitionXml;

            protected internal readonly Lazy<string> ProgId;
            protected internal readonly Lazy<IList<DefaultDocument>> DefaultDocuments;
            protected internal readonly Lazy<IList<FieldDefinition>> SharedFields;
            protected internal readonly Lazy<IList<FieldReference>> AssociatedFields;
            protected internal readonly Lazy<bool> AddSetNameFlag;
            protected internal readonly LazyTask<ContentType> ParentContentType;
            protected internal readonly LazyTask<IList<ContentType>> AllowedContentTypes;
            protected internal readonly LazyTask<string> DefaultDocumentsFolder;

            protected ContentTypeSource(ContentType curr)
            {
                ContentType = curr;
                Context = curr.client;
                // With PublicationOnly, concurrent first reads may each run the factory, but only
                // one result is published. An exception escaping a factory is not cached, and the
                // next read retries.
                ProgId = new Lazy<string>(() => GetProgId(), System.Threading.LazyThreadSafetyMode.PublicationOnly);
                DefaultDocuments = new Lazy<IList<DefaultDocument>>(() => GetDefaultDocuments(), System.Threading.LazyThreadSafetyMode.PublicationOnly);
                SharedFields = new Lazy<IList<FieldDefinition>>(() => GetSharedFields(), System.Threading.LazyThreadSafetyMode.PublicationOnly);
                AssociatedFields = new Lazy<IList<FieldReference>>(() => GetAssociatedFields(), System.Threading.LazyThreadSafetyMode.PublicationOnly);
                AddSetNameFlag = new Lazy<bool>(() => GetAddSetNamePropertyValue(), System.Threading.LazyThreadSafetyMode.PublicationOnly);
                // The three async values are wrapped in LazyTask so their work starts on first
                // read rather than at construction.
                ParentContentType = new LazyTask<ContentType>(() => GetParentContentTypeAsync(), System.Threading.LazyThreadSafetyMode.PublicationOnly);
                AllowedContentTypes = new LazyTask<IList<ContentType>>(() => PopulateAllowedContentTypesAsync(), System.Threading.LazyThreadSafetyMode.PublicationOnly);
                DefaultDocumentsFolder = new LazyTask<string>(() => DownloadDefaultDocumentsAsync(), System.Threading.LazyThreadSafetyMode.PublicationOnly);
            }

            protected abstract string GetProgId();
            protected abstract IList<DefaultDocument> GetDefaultDocuments();
            protected abstract IList<FieldDefinition> GetSharedFields();
            protected abstract IList<FieldReference> GetAssociatedFields();
            protected abstract bool GetAddSetNamePropertyValue();

            /// <summary>
            /// Default for providers that cannot resolve a parent: a completed task holding null.
            /// </summary>
            protected virtual Task<ContentType> GetParentContentTypeAsync()
            {
                return Task.FromResult<ContentType>(null);
            }

            /// <summary>
            /// Default result is null rather than an empty list, matching the XPath override's
            /// result when no overrides node exists.
            /// </summary>
            protected virtual Task<IList<ContentType>> PopulateAllowedContentTypesAsync()
            {
                return Task.FromResult<IList<ContentType>>(null);
            }

            /// <summary>
            /// Default result is an empty string, the same value the XPath override uses to signal
            /// a failed setup.
            /// </summary>
            protected virtual Task<string> DownloadDefaultDocumentsAsync()
            {
                return Task.FromResult(string.Empty);
            }
        }

        /// <summary>
        /// Reads a record whose definition arrives as an XML string. Each getter re-parses
        /// DefinitionXml into a fresh XPathDocument rather than keeping a parsed tree.
        /// </summary>
        private sealed class XPathContentTypeProvider : ContentTypeSource, IContentTypeLoader<XPathNavigator>
        {
            private XPathNavigator navigator;

            internal XPathContentTypeProvider(ContentType curr) : base(curr)
            {
            }

            public void LoadProperties(XPathNavigator document)
            {
                // Cloned so the stored navigator keeps its position when the caller later moves
                // the one passed in.
                this.navigator = document.Clone();
                // If any of these three nodes is missing, SelectSingleNode returns null and .Value
                // throws. The exception leaves the ContentType constructor, because nothing here
                // catches it.
                this.Id = document.SelectSingleNode(ResourceStrings.dyh(), SharePointClient.DefaultNamespaces).Value;
                this.Name3 = document.SelectSingleNode(ResourceStrings.flw(), SharePointClient.DefaultNamespaces).Value;
                this.DefinitionXml = document.SelectSingleNode(ResourceStrings.fgw(), SharePointClient.DefaultNamespaces).Value;
            }

            /// <summary>
            /// Reads one attribute from the definition's root element. On a parse failure or a
            /// document with no element, it falls back to the flh default, which is also the
            /// XmlElement provider's only value.
            /// </summary>
            protected override string GetProgId()
            {
                try
                {
                    // A null DefinitionXml makes the StringReader constructor throw
                    // ArgumentNullException, which the catch below turns into the default.
                    using (var xreader = new System.IO.StringReader(this.DefinitionXml))
                    {
                        var xdoc = new XPathDocument(xreader);
                        var xnav = xdoc.CreateNavigator();
                        // From the root node, MoveToFirstChild lands on the document element.
                        // GetAttribute with an empty namespace returns an empty string when the
                        // attribute is absent.
                        if (xnav.MoveToFirstChild())
                            return xnav.GetAttribute(ResourceStrings.flu(), "");
                    }
                }
                catch (Exception e)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewu(), ResourceStrings.flv(), e.Message);
                }
                return ResourceStrings.flh();
            }

            protected override IList<DefaultDocument> GetDefaultDocuments()
            {
                var docs = new List<DefaultDocument>();

                try
                {
                    using (var xreader = new System.IO.StringReader(this.DefinitionXml))
                    {
                        var xdoc = new XPathDocument(xreader);
                        var xnav = xdoc.CreateNavigator();
                        // The documents node is looked up with this type's namespace manager. If
                        // it is absent, control skips to the final return with the empty list.
                        var documentsNode = xnav.SelectSingleNode(ResourceStrings.fli(), ContentType.DefaultNamespaces);
                        if (documentsNode != null)
                        {
                            var docNodes = documentsNode.Select(ResourceStrings.flt());

                            foreach (XPathNavigator doc in docNodes)
                            {
                                // A per-item try means one bad node is logged and skipped while
                                // the rest are still collected.
                                try
                                {
                                    var name = doc.GetAttribute(ResourceStrings.flj(), string.Empty);
                                    var contentTypeId = doc.GetAttribute(ResourceStrings.flk(), string.Empty);
                                    LogHost.Trace(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ewu(), ResourceStrings.ewx(), name, contentTypeId));
                                    docs.Add(new DefaultDocument(name, contentTypeId));
                                }
                                catch (Exception e)
                                {
                                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewu(), ResourceStrings.ewx(), ResourceStrings.fls(), e.Message);
                                }
                            }
                            // Returns the possibly empty list. An error thrown while parsing also
                            // ends up returning whatever was collected before it.
                            return docs;
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewu(), ResourceStrings.ewx(), ex.Message);
                }

                return docs;
            }

            /// <summary>
            /// Turns each field node in the definition into a FieldDefinition from the parent list.
            /// The attribute value is matched case-insensitively against each field's Id.
            /// </summary>
            protected override IList<FieldDefinition> GetSharedFields()
            {
                try
                {
                    using (var xreader = new System.IO.StringReader(this.DefinitionXml))
                    {
                        var xdoc = new XPathDocument(xreader);
                        var xnav = xdoc.CreateNavigator();
                        var fieldsNode = xnav.SelectSingleNode(ResourceStrings.flf(), ContentType.DefaultNamespaces);
                        if (fieldsNode != null)
                        {
                            // Created only when the fields node exists. Otherwise the method
                            // returns a new empty list at the end.
                            var sharedFields = new List<FieldDefinition>();
                            var fieldNodes = fieldsNode.Select(ResourceStrings.flq());

                            foreach (XPathNavigator field in fieldNodes)
                            {
                                try
                                {
                                    var internalName = field.GetAttribute(ResourceStrings.ewo(), string.Empty);
                                    // .Result waits synchronously for the list's fields. Any
                                    // failure there is wrapped in AggregateException and caught by
                                    // the per-field handler, and with a null ParentList the throw
                                    // happens here.
                                    var sharedField = this.ContentType.ParentList.Fields.Result.FirstOrDefault(x => x.Id.Equals(internalName, StringComparison.InvariantCultureIgnoreCase));

                                    // A node with no matching list field is logged as a warning
                                    // and dropped, so the result can be shorter than the node
                                    // count.
                                    if (sharedField == null)
                                    {
                                        LogHost.GetLogger().WriteWarning(Guid.Empty, ResourceStrings.ewu(), ResourceStrings.eww(), string.Format(ResourceStrings.flr(), internalName));
                                        continue;
                                    }

                                    sharedFields.Add(sharedField);
                                    LogHost.Trace(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ewu(), ResourceStrings.eww(), sharedField.InternalName2, sharedField.DisplayName2));
                                }
                                catch (Exception e)
                                {
                                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewu(), ResourceStrings.eww(), ResourceStrings.fls(), e.Message);
                                }
                            }

                            return sharedFields;
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewu(), ResourceStrings.eww(), ex.Message);
                }
                return new List<FieldDefinition>();
            }

            /// <summary>
            /// Descends three levels, from the associated-field node to the all-field-references
            /// node to each field-ref node. A missing level makes the next call throw
            /// NullReferenceException, which the catch turns into an empty list.
            /// </summary>
            protected override IList<FieldReference> GetAssociatedFields()
            {
                try
                {
                    using (var xreader = new System.IO.StringReader(this.DefinitionXml))
                    {
                        var xdoc = new XPathDocument(xreader);
                        var xnav = xdoc.CreateNavigator();
                        XPathNavigator associatedFieldNode = xnav.SelectSingleNode(ResourceStrings.eqh(), SharePointClient.DefaultNamespaces);
                        XPathNavigator allFieldReferencesNode = associatedFieldNode.SelectSingleNode(ResourceStrings.enu(), SharePointClient.DefaultNamespaces);
                        XPathNavigator xn = allFieldReferencesNode.CreateNavigator();
                        XPathNodeIterator xIterator = xn.Select(ResourceStrings.flp(), SharePointClient.DefaultNamespaces);

                        var associatedFields = new List<FieldReference>();
                        foreach (XPathNavigator xRef in xIterator)
                        {
                            // Each missing attribute becomes an empty string rather than null, so
                            // FieldReference values are never null on this path.
                            var hidden = xRef.GetAttribute(ResourceStrings.Ә(), string.Empty);
                            var id = xRef.GetAttribute(ResourceStrings.dyp(), string.Empty);
                            var required = xRef.GetAttribute(ResourceStrings.ffg(), string.Empty);
                            var internalName = xRef.GetAttribute(ResourceStrings.dyi(), string.Empty);

                            var fieldrefs = new FieldReference();
                            fieldrefs.ID = id;
                            fieldrefs.Hidden = hidden;
                            fieldrefs.Required = required;
                            fieldrefs.InternalName = internalName;
                            associatedFields.Add(fieldrefs);
                        }

                        return associatedFields;
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewu(), ResourceStrings.fll(), ex.Message);
                }
                return new List<FieldReference>();
            }

            /// <summary>
            /// Reads the flag attribute from the documents node. A missing node returns false.
            /// </summary>
            protected override bool GetAddSetNamePropertyValue()
            {
                try
                {
                    using (var xreader = new System.IO.StringReader(this.DefinitionXml))
                    {
                        var xdoc = new XPathDocument(xreader);
                        var xnav = xdoc.CreateNavigator();
                        var documentsNode = xnav.SelectSingleNode(ResourceStrings.fli(), ContentType.DefaultNamespaces);
                        if (documentsNode != null)
                        {
                            string addSetNameProperty = documentsNode.GetAttribute(ResourceStrings.flm(), string.Empty);
                            // Convert.ToBoolean accepts "true" or "false" in any case. A missing
                            // attribute gives an empty string, which throws FormatException, so
                            // the catch logs it and the method returns false.
                            return Convert.ToBoolean(addSetNameProperty);
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewu(), ResourceStrings.fln(), ex.Message);
                }
                return false;
            }

            /// <summary>
            /// Fetches the parent record over the client and wraps it in a new ContentType sharing
            /// this type's ParentList. Any failure, including a null parent or a missing node, is
            /// logged and yields null.
            /// </summary>
            protected override async Task<ContentType> GetParentContentTypeAsync()
            {
                string partUrl;
                XPathDocument doc;
                XPathNavigator nav;
                XPathNavigator parentTypeNode;
                ContentType parentContentType;

                try
                {
                    // TrimEnd avoids a doubled slash when ServerRelativeUrl ends in '/'. For
                    // example, "/sites/hub/" becomes "/sites/hub" before the list id and this
                    // type's name are added.
                    partUrl = string.Format(
                        ResourceStrings.ewt(),
                        this.ContentType.ParentWeb.ServerRelativeUrl.TrimEnd('/'),
                        this.ContentType.ParentList.Id,
                        this.ContentType.Name2
                    );

                    // ConfigureAwait(false) lets the rest of the method run on any thread. This
                    // matters because the lazy wrapper may be awaited from synchronous callers.
                    doc = await this.ContentType.ParentList.Context
                                             .LoadXmlAsync(partUrl)
                                             .ConfigureAwait(false);

                    nav = doc.CreateNavigator();
                    parentTypeNode = nav.SelectSingleNode(ResourceStrings.ejz(), SharePointClient.DefaultNamespaces);
                    // If the node was not found, parentTypeNode is null and LoadProperties throws
                    // on Clone. The catch below then returns null.
                    parentContentType = new ContentType(this.ContentType.ParentList,
                        parentTypeNode);

                    return parentContentType;
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewu(), ResourceStrings.ewv(), ex.Message);
                }

                return null;
            }

            /// <summary>
            /// For each name listed under the overrides node, it collects every hub content type
            /// whose parent's name matches case-insensitively. A name listed twice adds the same
            /// hub types twice.
            /// </summary>
            protected override async Task<IList<ContentType>> PopulateAllowedContentTypesAsync()
            {
                List<ContentType> allowedContentTypes;
                XPathDocument doc;
                XPathNavigator nav;
                XPathNavigator allowedCTsOverridesNode;
                IList<ContentType> cTsInTheHub;
                String cTName;

                try
                {
                    LogHost.Trace(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ewk(), ResourceStrings.flo(), this.DefinitionXml));
                    using (var xreader = new System.IO.StringReader(this.DefinitionXml))
                    {
                        doc = new XPathDocument(xreader);
                        nav = doc.CreateNavigator();
                        // Without this node the method returns null, not an empty list, so callers
                        // must treat null as "no overrides".
                        allowedCTsOverridesNode = nav.SelectSingleNode(ResourceStrings.ewm(), ContentType.DefaultNamespaces);

                        if (allowedCTsOverridesNode != null)
                        {
                            // The hub's type list is awaited once, before the loop, and reused for
                            // every override name.
                            cTsInTheHub = await this.ContentType.ParentList.ContentTypes;
                            allowedContentTypes = new List<ContentType>();

                            foreach (XPathNavigator cTNode in allowedCTsOverridesNode.Select(ResourceStrings.ewn()))
                            {
                                try
                                {
                                    cTName = cTNode.GetAttribute(ResourceStrings.ewo(), string.Empty);
                                    LogHost.Trace(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ewk(), ResourceStrings.ewp(), ResourceStrings.ews(), cTName));
                                    // Each candidate's parent is awaited separately. The cost is
                                    // therefore the number of names times the number of hub types,
                                    // and a failing candidate is logged without stopping the scan.
                                    foreach (var cT in cTsInTheHub)
                                    {
                                        try
                                        {
                                            var ct = await cT.ParentContentTypeAsync.ConfigureAwait(false);
                                            if (ct != null && ct.Name2.Equals(cTName, StringComparison.InvariantCultureIgnoreCase))
                                                allowedContentTypes.Add(cT);
                                        }
                                        catch (Exception ex)
                                        {
                                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewk(), ResourceStrings.ewp(), ResourceStrings.ewq(), ex.Message);
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewk(), ResourceStrings.ewp(), ResourceStrings.ewr(), ex.Message);
                                }
                            }

                            return allowedContentTypes;
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewk(), ResourceStrings.ewp(), ex.Message);
                }

                return null;
            }

            /// <summary>
            /// Creates a fresh folder, saves the definition XML beside it, and streams each default
            /// document from the server into that folder. Individual download failures are logged
            /// and skipped, and the folder path is still returned.
            /// </summary>
            protected override async Task<string> DownloadDefaultDocumentsAsync()
            {
                string hubFolderName;
                string hubFolderFullPath;
                int underScore;
                string fileName;
                string serverRelUrl;
                HttpResponseMessage messageResult;
                System.IO.FileInfo downloadedFile;
                System.IO.FileStream fs;
                string fileNameChanged;

                try
                {
                    // An empty list passes this check, leaving a newly created, empty folder plus
                    // the definition file.
                    if (this.ContentType.DefaultDocuments == null)
                        return string.Empty;

                    // A new Guid per call keeps repeated downloads from writing into the same
                    // folder.
                    hubFolderName = Guid.NewGuid().ToString(ResourceStrings.ewd());
                    hubFolderFullPath = System.IO.Path.Combine(this.ContentType.ParentList.Context.TimestampDocumentSetFolder, hubFolderName);
                    if (!System.IO.Directory.Exists(hubFolderFullPath))
                        System.IO.Directory.CreateDirectory(hubFolderFullPath);
                    // The definition file goes into the parent timestamp folder, next to the new
                    // folder, with a name derived from hubFolderName.
                    System.IO.File.WriteAllText(System.IO.Path.Combine(this.ContentType.ParentList.Context.TimestampDocumentSetFolder, string.Format(ResourceStrings.ewe(), hubFolderName)), this.DefinitionXml, System.Text.Encoding.UTF8);

                    // The base URL is built once from the list URL and this type's Id. Each file
                    // URL then appends only the file name.
                    serverRelUrl = string.Format(ResourceStrings.ewf(), this.ContentType.ParentList.ServerRelativeUrl, this.Id);

                    foreach (var item in this.ContentType.DefaultDocuments)
                    {
                        try
                        {
                            // The server file name is the part after the last separator. If the
                            // separator is absent, LastIndexOf returns -1 and Substring(0) keeps
                            // the whole name.
                            underScore = item.Name.LastIndexOf(ResourceStrings.eav(), StringComparison.InvariantCultureIgnoreCase);
                            fileName = item.Name.Substring(underScore + 1);
                            var fileUrl = string.Format(ResourceStrings.ewg(), serverRelUrl, fileName);
                            // ResponseHeadersRead returns once headers arrive, so the body is
                            // streamed straight into the file below instead of being buffered
                            // first.
                            messageResult = await this.ContentType.ParentList.Context.SendRequestAsync(fileUrl, HttpCompletionOption.ResponseHeadersRead, System.Threading.CancellationToken.None);

                            if (messageResult.IsSuccessStatusCode)
                            {
                                // The local name drops one leading separator and then replaces
                                // each remaining one with the ebf string. It therefore differs
                                // from the server file name computed above.
                                fileNameChanged = item.Name.StartsWith(ResourceStrings.eav(), StringComparison.InvariantCultureIgnoreCase) ? item.Name.Substring(1) : item.Name;
                                downloadedFile = new System.IO.FileInfo(System.IO.Path.Combine(hubFolderFullPath, fileNameChanged.Replace(ResourceStrings.eav(), ResourceStrings.ebf())));
                                // Resolves the combined path and rejects names that leave the
                                // download folder, such as ones with ".." segments. The throw is
                                // caught per item, logged, and the loop moves on.
                                if (!IsInsideFolder(hubFolderFullPath, downloadedFile.FullName))
                                    throw new InvalidOperationException("The default document path lies outside the download folder.");
                                // The local name may contain path separators, so intermediate
                                // subfolders are created on demand.
                                if (!downloadedFile.Directory.Exists)
                                    downloadedFile.Directory.Create();

                                using (fs = new System.IO.FileStream(downloadedFile.FullName, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.Write))
                                {
                                    await messageResult.Content.CopyToAsync(fs).ConfigureAwait(false);
                                    fs.Flush();
                                    LogHost.Trace(() => LogHost.GetLogger().WriteLine(Guid.Empty, ResourceStrings.ewh(), ResourceStrings.ewi(), ResourceStrings.ewl(), item.Name, fileUrl, downloadedFile.FullName, messageResult.StatusCode.ToString()));
                                }
                            }
                            else
                            {
                                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewh(), ResourceStrings.ewi(), ResourceStrings.ewj(), fileUrl, messageResult.StatusCode.ToString());
                            }
                        }
                        catch (AggregateException ae)
                        {
                            // Handle logs each inner exception and returns true for all of them,
                            // so nothing is rethrown and the loop continues.
                            ae.Handle(e => {
                                LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewh(), ResourceStrings.ewi(), e.GetType().ToString(), e.Message);
                                return true;
                            });
                        }
                        catch (Exception ex)
                        {
                            LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewk(), ResourceStrings.ewi(), item.Name, item.ContentTypeId, ex.Message);
                        }
                    }

                    // Reached even when every download failed, so a non-empty result does not mean
                    // any file was written.
                    return hubFolderFullPath;
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.ewk(), ResourceStrings.ewi(), ex.Message);
                }
                return string.Empty;
            }

            /// <summary>
            /// Compares full paths after normalizing the folder to end in exactly one separator.
            /// For folder C:\d\abc, the path C:\d\abc\..\abcd\f resolves to C:\d\abcd\f and fails,
            /// because the appended separator stops the sibling abcd from matching. The folder path
            /// itself also fails.
            /// </summary>
            private static bool IsInsideFolder(string folder, string path)
            {
                var root = System.IO.Path.GetFullPath(folder).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) + System.IO.Path.DirectorySeparatorChar;
                return System.IO.Path.GetFullPath(path).StartsWith(root, StringComparison.OrdinalIgnoreCase);
            }
        }

        /// <summary>
        /// Reads a record held as an XmlElement. Getters re-serialize element.OuterXml and parse it
        /// again. The async members are not overridden, so parent, allowed types and download
        /// folder fall back to the base defaults.
        /// </summary>
        private sealed class XmlElementContentTypeProvider : ContentTypeSource, IContentTypeLoader<System.Xml.XmlElement>
        {
            private System.Xml.XmlElement element;

            internal XmlElementContentTypeProvider(ContentType curr) : base(curr)
            {
            }

            public void LoadProperties(System.Xml.XmlElement document)
            {
                // Kept by reference, so getters see the element's content as it is at their first
                // read.
                this.element = document;
                this.Name3 = XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.dyi());
                this.Id = XmlElementExtensions.GetAttributeOrWarn(document, ResourceStrings.dyp());
            }

            /// <summary>
            /// Starts at false, so a missing documents node, a missing attribute, an unparsable
            /// value or an exception all return false.
            /// </summary>
            protected override bool GetAddSetNamePropertyValue()
            {
                bool addSetNameProperty = false;
                try
                {
                    using (var xreader = new System.IO.StringReader(element.OuterXml))
                    {
                        var xdoc = new XPathDocument(xreader);
                        var xnav = xdoc.CreateNavigator();
                        var documentsNode = xnav.SelectSingleNode(ResourceStrings.fli(), ContentType.DefaultNamespaces);
                        if (documentsNode != null)
                        {
                            // TryParse leaves addSetNameProperty false when parsing fails, and
                            // Convert.ToBoolean of a bool returns it unchanged.
                            bool.TryParse(documentsNode.GetAttribute(ResourceStrings.flm(), string.Empty), out addSetNameProperty);
                            return Convert.ToBoolean(addSetNameProperty);
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.flg(), ResourceStrings.fln(), ex.Message);
                }
                return addSetNameProperty;
            }

            protected override IList<FieldReference> GetAssociatedFields()
            {
                var associatedFields = new List<FieldReference>();
                string innerXml = string.Empty;

                try
                {
                    // If several children carry this name, the last one wins. If none does,
                    // innerXml stays empty, LoadXml throws XmlException, and the catch returns the
                    // empty list.
                    foreach (System.Xml.XmlNode item in element.ChildNodes)
                    {
                        if (item.Name == ResourceStrings.enu())
                        {
                            innerXml = item.OuterXml;
                        }
                    }

                    System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                    doc.LoadXml(innerXml);
                    System.Xml.XmlNode root = doc.DocumentElement;

                    // An indexer returns null for a missing attribute, and .Value then throws. The
                    // outer catch ends the loop and returns only the references collected before
                    // it.
                    foreach (System.Xml.XmlNode node in root)
                    {
                        string hidden = node.Attributes[ResourceStrings.dyp()].Value;
                        string required = node.Attributes[ResourceStrings.ffg()].Value;
                        string internalName = node.Attributes[ResourceStrings.dyi()].Value;
                        string id = node.Attributes[ResourceStrings.Ә()].Value;

                        var fieldrefs = new FieldReference();
                        // The local names are swapped relative to what they read, but the final
                        // mapping matches the XPath provider: the dyp attribute goes into ID and
                        // the Ә attribute into Hidden.
                        fieldrefs.ID = hidden;
                        fieldrefs.Required = required;
                        fieldrefs.InternalName = internalName;
                        fieldrefs.Hidden = id;
                        associatedFields.Add(fieldrefs);
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.flg(), ResourceStrings.fll(), ex.Message);
                }

                return associatedFields;
            }

            /// <summary>
            /// Parses the documents node into a separate XmlDocument and yields one DefaultDocument
            /// per child. A missing documents node or a parse error returns the list as it stands.
            /// </summary>
            protected override IList<DefaultDocument> GetDefaultDocuments()
            {
                var docs = new List<DefaultDocument>();
                string name = string.Empty;
                string contentTypeId = string.Empty;
                try
                {
                    using (var xreader = new System.IO.StringReader(element.OuterXml))
                    {
                        var xdoc = new XPathDocument(xreader);
                        var xnav = xdoc.CreateNavigator();
                        var documentsNode = xnav.SelectSingleNode(ResourceStrings.fli(), ContentType.DefaultNamespaces);
                        if (documentsNode != null)
                        {
                            string innerXml = documentsNode.OuterXml;
                            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                            doc.LoadXml(innerXml);
                            System.Xml.XmlNode root = doc.DocumentElement;

                            // Each child is cast to XmlElement. A non-element child throws
                            // InvalidCastException, which the outer catch turns into a partial
                            // list.
                            foreach (System.Xml.XmlElement item in root)
                            {
                                if (item.Attributes[ResourceStrings.flj()] != null)
                                    name = XmlElementExtensions.GetAttributeOrWarn(item, ResourceStrings.flj());
                                if (item.Attributes[ResourceStrings.flk()] != null)
                                    contentTypeId = XmlElementExtensions.GetAttributeOrWarn(item, ResourceStrings.flk());
                                docs.Add(new DefaultDocument(name, contentTypeId));
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.flg(), ResourceStrings.ewx(), ex.Message);
                }
                return docs;
            }

            /// <summary>
            /// No definition is parsed here, so this provider always reports the same default value
            /// that the XPath provider uses as its fallback.
            /// </summary>
            protected override string GetProgId()
            {
                return ResourceStrings.flh();
            }

            /// <summary>
            /// Matches each field node against the parent list's fields by Id, as the XPath
            /// provider does. Unmatched nodes are skipped without a warning, and any exception ends
            /// the scan with the fields found so far.
            /// </summary>
            protected override IList<FieldDefinition> GetSharedFields()
            {
                string internalName = string.Empty;
                var sharedFields = new List<FieldDefinition>();

                try
                {
                    using (var xreader = new System.IO.StringReader(element.OuterXml))
                    {
                        var xdoc = new XPathDocument(xreader);
                        var xnav = xdoc.CreateNavigator();
                        var fieldsNode = xnav.SelectSingleNode(ResourceStrings.flf(), ContentType.DefaultNamespaces);
                        if (fieldsNode != null)
                        {
                            string innerXml = fieldsNode.OuterXml;
                            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                            doc.LoadXml(innerXml);
                            System.Xml.XmlNode root = doc.DocumentElement;

                            foreach (System.Xml.XmlElement item in root)
                            {
                                if (item.Attributes[ResourceStrings.ewo()] != null)
                                    internalName = XmlElementExtensions.GetAttributeOrWarn(item, ResourceStrings.ewo());
                                // Waits synchronously on the list's field task. With a null
                                // ParentList this throws, and the catch returns the list as it is.
                                FieldDefinition sharedField = this.ContentType.ParentList.Fields.Result.FirstOrDefault(x => x.Id.Equals(internalName, StringComparison.InvariantCultureIgnoreCase));

                                if (sharedField != null)
                                    sharedFields.Add(sharedField);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogHost.GetLogger().WriteError(Guid.Empty, ResourceStrings.flg(), ResourceStrings.eww(), ex.Message);
                }

                return sharedFields;
            }
        }

        /// <summary>
        /// Lets the ContentType constructors reach the right LoadProperties overload through an
        /// as-cast, without exposing the concrete provider types.
        /// </summary>
        private interface IContentTypeLoader<T> where T : class
        {
            void LoadProperties(T document);
        }

        /// <summary>
        /// Represents a field that is associated with the content type.
        /// </summary>
        public sealed class FieldReference
        {
            /// <summary>
            /// Identifier.
            /// </summary>
            public string ID { get; internal set; }

            /// <summary>
            /// Indicates the associated field is required or not.
            /// </summary>
            public string Required { get; internal set; }

            /// <summary>
            /// Indicates the internal name of the associated field.
            /// </summary>
            public string InternalName { get; internal set; }

            /// <summary>
            /// Indicates the associated field is hidden or not.
            /// </summary>
            public string Hidden { get; internal set; }
        }

        /// <summary>
        /// Represents a document in the Content Type Hub.
        /// </summary>
        public class DefaultDocument
        {
            /// <summary>
            /// Stores the two values unchanged. Both providers pass attribute strings here, and the
            /// XPath provider uses empty strings for missing attributes.
            /// </summary>
            public DefaultDocument(string name, string id)
            {
                this.Name = name;
                this.ContentTypeId = id;
            }

            /// <summary>
            /// Gets the default document name.
            /// </summary>
            public string Name
            {
                get;
                private set;
            }

            /// <summary>
            /// Gets the ID of the content type where the default document is located.
            /// </summary>
            public string ContentTypeId
            {
                get;
                private set;
            }
        }
    }
}
