/*
 * Wraps one SharePoint list view and exposes its title, id, url, flags, raw XML, view query and
 * field names. The private constructor picks a backing source from the client's ApiHandlerType2:
 * Rest selects RestViewSource, which is fed an XPathNavigator, and any other value selects
 * XmlViewSource, which is fed an XmlElement. Each internal constructor runs that private
 * constructor first, then sets the parent list and web and hands its node to the source's
 * LoadProperties. The query and field names are produced on first access through LazyTask
 * wrappers. Caught exceptions are logged, and each method then returns what it holds at that point
 * instead of throwing.
 */
using App.Helpers;

namespace App.Principals 
{
    /// <summary>
    /// Every property reads the source's fields on each access, so the values reflect the latest
    /// LoadProperties or MountAsync call.
    /// </summary>
    public class SharePointView
    {
        #region Public Properties

        public string Title => source.title;

        public string Id => source.id.ToString();

        public string Url => source.url;

        /// <summary>
        /// For REST this returns SharePointClient.DelayTask and changes nothing. For XML it fetches
        /// the view again and replaces RawXml. Because FieldNames is produced once and then kept by
        /// its LazyTask, a Mount made after FieldNames was first read does not change the names
        /// returned.
        /// </summary>
        public System.Threading.Tasks.Task Mount() => source.MountAsync();

        public ContentScanner ParentList { get; private set;}

        public SharePointWeb ParentWeb { get; private set;}

        /// <summary>
        /// The factory runs only when this property is first read, and the wrapper is created once
        /// per view, so every read goes through the same LazyTask.
        /// </summary>
        public System.Threading.Tasks.Task<string> ViewQuery => source.viewQueryLazy.Value;

        public bool IsDefaultView => source.isDefaultView;

        public string RawXml => source.rawXml;

        public string ViewType => source.viewType;

        public bool IsHidden => source.isHidden;

        public System.Xml.XPath.XPathNavigator _navigator { get; private set; }

        public System.Threading.Tasks.Task<System.Collections.Generic.List<string>> FieldNames => source.fieldNamesLazy.Value;

        internal SharePointClient Context => context;

        #endregion Public Properties

        #region Private Fields

        /// <summary>
        /// Assigned once in the private constructor and never replaced. Its concrete type decides
        /// which IDocumentLoader cast in the internal constructors succeeds.
        /// </summary>
        private readonly ViewSourceBase source;
        private readonly SharePointClient context;
        #endregion Private Fields

        #region Private Methods

        /// <summary>
        /// context must be assigned before the source is created, because the ViewSourceBase
        /// constructor reads view.context.
        /// </summary>
        private SharePointView(SharePointClient client)
        {
            context = client;
            if (context.ApiHandlerType2 == Pelvera.SharePoint.Core.WebApiHandlerType.Rest)
                source = new RestViewSource(this);
            else
                source = new XmlViewSource(this);
        }

        #endregion Private Methods

        #region Internal Constructors

        /// <summary>
        /// Callers use this constructor when the client's handler is Rest. Only RestViewSource
        /// implements the navigator loader, so with any other handler the cast below yields null.
        /// </summary>
        internal SharePointView(ContentScanner list, System.Xml.XPath.XPathNavigator navigator) : this(list.Context)
        {
            ParentList = list;
            ParentWeb = list.ApiHandler;
            var loader = source as IDocumentLoader<System.Xml.XPath.XPathNavigator>;
            loader.LoadProperties(navigator);
        }

        /// <summary>
        /// Counterpart for non-Rest clients: only XmlViewSource implements the XmlElement loader.
        /// </summary>
        internal SharePointView(ContentScanner list, System.Xml.XmlElement element) : this(list.Context)
        {
            ParentList = list;
            ParentWeb = ParentList.ApiHandler;

            var loader = source as IDocumentLoader<System.Xml.XmlElement>;
            loader.LoadProperties(element);
        }

        #endregion Internal Constructors

        /// <summary>
        /// Lets each constructor pass its own node type to whichever source implements the matching
        /// loader.
        /// </summary>
        private interface IDocumentLoader<T> where T : class
        {
            void LoadProperties(T document);
        }
        /// <summary>
        /// Holds the parsed view values and the lazily produced query and field-name tasks.
        /// Subclasses fill the fields in LoadProperties and supply the three async operations.
        /// </summary>
        private abstract class ViewSourceBase
        {
            #region Protected Fields

            protected readonly SharePointView owner;

            protected readonly SharePointClient context;


            #endregion Protected Fields

            #region Protected Constructors

            protected ViewSourceBase(SharePointView view)
            {
                owner = view;
                context = view.context;

                // The lazies wrap lambdas, so GetViewQueryAsync and GetFieldsAsync run only on
                // first access. By then LoadProperties has set navigator or element and id;
                // calling them directly here would run them before those fields exist.
                viewQueryLazy = new global::Pelvera.SharePoint.Core.Utilities.LazyTask<string>(() => GetViewQueryAsync(), System.Threading.LazyThreadSafetyMode.PublicationOnly);
                fieldNamesLazy = new global::Pelvera.SharePoint.Core.Utilities.LazyTask<System.Collections.Generic.List<string>>(() => GetFieldsAsync(), System.Threading.LazyThreadSafetyMode.PublicationOnly);
            }

            #endregion Protected Constructors

            #region Protected Internal Fields

            protected internal string title;

            protected internal System.Guid id;

            protected internal string url;

            protected internal bool isDefaultView;

            protected internal string rawXml;

            protected internal string viewType;

            protected internal bool isHidden;
            protected internal global::Pelvera.SharePoint.Core.Utilities.LazyTask<System.Collections.Generic.List<string>> fieldNamesLazy;

            protected internal readonly global::Pelvera.SharePoint.Core.Utilities.LazyTask<string> viewQueryLazy;
            #endregion Protected Internal Fields

            #region Protected Methods

            protected abstract System.Threading.Tasks.Task<string> GetViewQueryAsync();

            #endregion Protected Methods

            #region Protected Internal Methods

            protected internal abstract System.Threading.Tasks.Task<System.Collections.Generic.List<string>> GetFieldsAsync();

            protected internal abstract System.Threading.Tasks.Task MountAsync();


            #endregion Protected Internal Methods
        }
        /// <summary>
        /// REST-backed source that reads every value from the view's XPath node and fetches field
        /// names with a separate request.
        /// </summary>
        private sealed class RestViewSource : ViewSourceBase, IDocumentLoader<System.Xml.XPath.XPathNavigator>
        {
            #region Private Fields

            private System.Xml.XPath.XPathNavigator navigator;

            #endregion Private Fields

            #region Internal Constructors

            internal RestViewSource(SharePointView view) : base(view)
            {

            }

            #endregion Internal Constructors

            #region Public Methods

            public void LoadProperties(System.Xml.XPath.XPathNavigator document)
            {
                // Clone gives this source its own cursor on the same node, so later moves of the
                // caller's navigator do not change what GetViewQueryAsync reads.
                navigator = document.Clone();

                // SelectSingleNode returns null when nothing matches, so a missing title, id or
                // url node ends in a NullReferenceException. new Guid throws FormatException when
                // the text is not a GUID.
                title = document.SelectSingleNode(ResourceStrings.dyw(), SharePointClient.DefaultNamespaces).Value;
                id = new System.Guid(document.SelectSingleNode(ResourceStrings.ҹ(), SharePointClient.DefaultNamespaces).Value);
                url = document.SelectSingleNode(ResourceStrings.erq(), SharePointClient.DefaultNamespaces).Value;
                isDefaultView = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.fcr(), SharePointClient.DefaultNamespaces), ResourceStrings.fcn()).ValueAsBoolean;
                viewType = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.fcs(), SharePointClient.DefaultNamespaces), ResourceStrings.fct()).Value;
                rawXml = XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.fcu(), SharePointClient.DefaultNamespaces), ResourceStrings.fcv()).Value;
                isHidden = navigator.SelectSingleNode(ResourceStrings.һ(), SharePointClient.DefaultNamespaces).ValueAsBoolean;
            }

            #endregion Public Methods

            #region Protected Methods

            /// <summary>
            /// Reads the query synchronously from the stored navigator and wraps it in a completed
            /// task. This must run after LoadProperties, because navigator is null before then. On
            /// an exception it logs and returns an empty string.
            /// </summary>
            protected override System.Threading.Tasks.Task<string> GetViewQueryAsync()
            {
                try
                {
                    return System.Threading.Tasks.Task.FromResult(XPathExtensions.RequireNavigator(navigator.SelectSingleNode(ResourceStrings.fcp(), SharePointClient.DefaultNamespaces), ResourceStrings.elz()).Value);
                    
                }
                catch (System.Exception e)
                {
                    
                    Diagnostics2.LogHost.GetActiveLogWriter().WriteLine(System.Guid.Empty,ResourceStrings.fcq(), ResourceStrings.elz(), e.Message);
                    
                }
            return System.Threading.Tasks.Task.FromResult(string.Empty);
            }

            /// <summary>
            /// Loads the XML at the built request URL and collects the text of every field node
            /// under every matched view node, in document order. A null document logs a warning
            /// with the web and list identity and returns an empty list. An exception logs an error
            /// and returns the names added before it.
            /// </summary>
            protected internal override async System.Threading.Tasks.Task<System.Collections.Generic.List<string>> GetFieldsAsync()
            {
                var fieldNames = new System.Collections.Generic.List<string>();

                try
                {
                    // TrimEnd removes every trailing slash: "/sites/a//" becomes "/sites/a", and
                    // "/" becomes an empty string.
                    var requestUrl = string.Format(ResourceStrings.ema(), owner.ParentWeb.ServerRelativeUrl.TrimEnd('/'), owner.ParentList.Id, id);

                    var document =
                        await context.LoadXmlDocumentAsync(requestUrl, System.Threading.CancellationToken.None);

                    if (document != null)
                    {
                        var navi = document.CreateNavigator();

                        System.Xml.XPath.XPathNodeIterator views = navi.Select(ResourceStrings.ejz(), SharePointClient.DefaultNamespaces);

                        while (views.MoveNext())
                        {
                            var viewNode = views.Current;
                            var viewFields = viewNode.SelectSingleNode(ResourceStrings.emb(), SharePointClient.DefaultNamespaces);

                            var fields = viewFields.Select(
                                ResourceStrings.emc(), SharePointClient.DefaultNamespaces);
                            while (fields.MoveNext())
                            {
                                var field = fields.Current;

                                fieldNames.Add(field.Value);
                            }
                        }
                    }
                    else
                    {
                        Diagnostics2.LogHost.GetActiveLogWriter().WriteWarning(System.Guid.Empty,
                            owner.ParentWeb.Url,
                            owner.ParentWeb.ServerRelativeUrl, owner.ParentList.Path,
                            owner.ParentList.Id.ToString());
                    }
                }
                catch (System.Exception e)
                {
                    Diagnostics2.LogHost.GetActiveLogWriter().WriteError(System.Guid.Empty,ResourceStrings.emd(),
                        ResourceStrings.ejf(), e.Message);
                }
                return fieldNames;
            }

            /// <summary>
            /// There is nothing to load for REST, so the shared SharePointClient.DelayTask is
            /// returned.
            /// </summary>
            protected internal override System.Threading.Tasks.Task MountAsync()
            {
                return SharePointClient.DelayTask;
            }

            #endregion Protected Methods
        }
        /// <summary>
        /// Source for the non-REST handler. Values come from the attributes of a view XmlElement,
        /// and the query and fields come from the server or from RawXml.
        /// </summary>
        private sealed class XmlViewSource : ViewSourceBase, IDocumentLoader<System.Xml.XmlElement>
        {
            #region Private Fields

            private System.Xml.XmlElement element;

            #endregion Private Fields

            #region Internal Constructors

            internal XmlViewSource(SharePointView view) : base(view)
            {

            }

            #endregion Internal Constructors

            #region Public Methods

            public void LoadProperties(System.Xml.XmlElement document)
            {
                // The element is kept by reference; GetViewQueryAsync later reads its id attribute
                // from it.
                element = document;

                title = XmlElementExtensions.GetAttributeOrWarn(document,ResourceStrings.fcm());
                id = new System.Guid(XmlElementExtensions.GetAttributeOrWarn(document,ResourceStrings.dyi()));
                url = XmlElementExtensions.GetAttributeOrWarn(document,ResourceStrings.fcf());
                // Hidden, default-view and view type are optional: an absent or empty value leaves
                // the default (false, or null for viewType). Convert.ToBoolean accepts "true" or
                // "false" in any case, with surrounding whitespace, and throws FormatException for
                // any other text.
                var hidden = XmlElementExtensions.GetAttributeOrWarn(document,ResourceStrings.Ә());
                if (!string.IsNullOrEmpty(hidden))
                    isHidden = System.Convert.ToBoolean(hidden);

                // Checking Attributes first means GetAttributeOrWarn is called only for an
                // attribute that is present.
                if (element.Attributes[ResourceStrings.fcn()] != null)
                    isDefaultView = System.Convert.ToBoolean(XmlElementExtensions.GetAttributeOrWarn(element,ResourceStrings.fcn()));


                // Here RawXml is the element's own markup until MountAsync replaces it with the
                // markup fetched from the server.
                rawXml = element.OuterXml;

                if (element.Attributes[ResourceStrings.fco()] != null)
                    viewType = XmlElementExtensions.GetAttributeOrWarn(element,ResourceStrings.fco());
            }

            #endregion Public Methods

            #region Protected Methods

            /// <summary>
            /// Fetches the view from the parent web's URL plus a fixed suffix, then looks among the
            /// direct children of the returned node for one with the given name. The result is an
            /// empty string if no child matches or if the fetch fails, in which case the error is
            /// logged.
            /// </summary>
            protected override async System.Threading.Tasks.Task<string> GetViewQueryAsync()
            {
                var query = string.Empty;
                var viewId = string.Empty;

                try
                {
                    // The Views object is disposed when the block ends, which is after the awaited
                    // fetch has completed.
                    using (var views = new Pelvera.SharePoint.Core.ViewManagement.Views(context))
                    {
                        views.Url = owner.ParentWeb.Url.TrimEnd('/') + ResourceStrings.elr();
                        if (element.Attributes[ResourceStrings.dyi()] != null)
                            viewId = XmlElementExtensions.GetAttributeOrWarn(element,ResourceStrings.dyi());
                        // The list id is passed first, as in MountAsync. viewId
                        // stays empty when the element has no id attribute.
                        var viewNode = await Pelvera.SharePoint.Core.ViewManagement.ViewsHelper.GetViewByIdAsync(views,
                            owner.ParentList.Id.ToString(), viewId);

                        // The loop keeps overwriting query, so when two children match, the later
                        // one wins.
                        foreach (System.Xml.XmlNode child in viewNode.ChildNodes)
                        {
                            if (child.Name == ResourceStrings.Π())
                            {
                                query = child.OuterXml;
                            }
                        }
                    }
                }
                catch (System.Exception e)
                {
                    Diagnostics2.LogHost.GetActiveLogWriter().WriteError(System.Guid.Empty,ResourceStrings.eje(),
                        ResourceStrings.elz(), e.Message);
                }
                return query;
            }

            /// <summary>
            /// Parses RawXml and collects the field names. A null or empty RawXml returns an empty
            /// list without logging.
            /// </summary>
            protected internal override async System.Threading.Tasks.Task<System.Collections.Generic.List<string>> GetFieldsAsync()
            {
                var fieldNames = new System.Collections.Generic.List<string>();
                try
                {
                    // HTML-decoding turns entity-escaped markup such as "&lt;View&gt;" into real
                    // elements before LoadXml parses it.
                    var decodedXml =
                        System.Web.HttpUtility.HtmlDecode(rawXml);
                    var viewXml = decodedXml;
                    System.Xml.XmlNode viewFields = null;
                    if (!string.IsNullOrEmpty(viewXml))
                    {
                        var viewDocument = new System.Xml.XmlDocument();
                        var namespaceManager = new System.Xml.XmlNamespaceManager(viewDocument.NameTable);
                        namespaceManager.AddNamespace(ResourceStrings.eln(),ResourceStrings.elt());
                        viewDocument.LoadXml(viewXml);
                        var viewPath = ResourceStrings.elu();
                        var fieldsPath = ResourceStrings.elv();
                        // A VersionFamily below 3 switches to the alternative view and field
                        // paths; for 3 and above the two defaults set above stay.
                        if ((int)context.VersionFamily < 3)
                        {
                            viewPath = ResourceStrings.elw();
                            fieldsPath = ResourceStrings.elx();
                        }

                        var viewNode = viewDocument.SelectSingleNode(viewPath, namespaceManager);
                        // When the attribute is missing, one is added with a fixed value. The
                        // change is made only in the local viewDocument; RawXml is not updated.
                        if (viewNode.Attributes[ResourceStrings.eiw()] == null)
                        {
                            var attribute = viewDocument.CreateAttribute(ResourceStrings.eiw());
                            attribute.Value = ResourceStrings.ely();

                            viewNode.Attributes.Append(attribute);
                        }

                        viewFields = viewDocument.SelectSingleNode(fieldsPath, namespaceManager);
                        // foreach casts every child of the fields node to XmlElement, so a text or
                        // comment child throws InvalidCastException, and a missing view or fields
                        // node throws NullReferenceException. In both cases the catch logs the
                        // error and the names gathered so far are returned.
                        foreach (System.Xml.XmlElement field in viewFields)
                        {
                            // The name is taken from the first attribute, whatever it is called,
                            // so the attribute order in the markup decides the value.
                            var fieldName = field.Attributes[0].Value;
                            fieldNames.Add(fieldName);
                        }
                    }
                }
                catch (System.Exception e)
                {
                    Diagnostics2.LogHost.GetActiveLogWriter().WriteError(System.Guid.Empty,ResourceStrings.els(),
                        ResourceStrings.ejf(), e.Message);
                }

                // The list is already complete here; wrapping it in a task only satisfies the
                // async signature.
                return await System.Threading.Tasks.Task.FromResult(fieldNames);
            }

            /// <summary>
            /// Fetches the view by list id and this view's id and stores the returned node's markup
            /// in rawXml. On failure the error is logged and rawXml keeps its earlier value. This
            /// must run before the first FieldNames read for the fetched markup to be parsed.
            /// </summary>
            protected internal override async System.Threading.Tasks.Task MountAsync()
            {
                try
                {
                    using (var views = new Pelvera.SharePoint.Core.ViewManagement.Views(context))
                    {
                        views.Url = owner.ParentWeb.Url.TrimEnd('/') + ResourceStrings.elr();
                        var viewNode =
                            await Pelvera.SharePoint.Core.ViewManagement.ViewsHelper.GetViewByIdAsync(views,
                                owner.ParentList.Id.ToString(),
                                id.ToString());
                        rawXml = viewNode.OuterXml;
                    }
                }
                catch (System.Exception e)
                {
                    Diagnostics2.LogHost.GetActiveLogWriter().WriteError(System.Guid.Empty,ResourceStrings.els(),
                        ResourceStrings.ejo(), e.Message);
                }
            }

            #endregion Protected Methods
        }
    }
}
