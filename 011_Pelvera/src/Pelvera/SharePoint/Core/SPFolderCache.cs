/*
 * Describes a SharePoint folder whose properties stay empty until MountAsync fills them through a
 * handler chosen from the context's API type. The REST handler makes two requests for the item's
 * folder, one for name, path and unique ID and one for the folder's list item fields with version
 * and times. The object model handler copies these values from the parent item instead. Public
 * properties just read the handler's fields, so they only hold data once MountAsync has finished.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Web;
using System.Xml;
using System.Xml.XPath;
using Pelvera.SharePoint.Core.Extensions;
using Pelvera.SharePoint.Core.Utilities;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Represents a folder within a SharePoint list.
    /// </summary>
    public class SPFolderCache
    {

        private readonly BaseHandler handler;
        private readonly SPClaimsContext context;
        private readonly SPItemCache parentItem;

        /// <summary>
        /// This constructor leaves parentItem null, and both MountAsync handlers read the item, so
        /// a folder built only from a context has nothing to mount from.
        /// </summary>
        internal SPFolderCache(SPClaimsContext context)
        {
            this.context = context;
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
        /// Runs the context constructor first, which already builds the handler; the handler
        /// reaches the item later through its folder reference.
        /// </summary>
        internal SPFolderCache(SPItemCache item)
            : this(item.Context)
        {
            this.parentItem = item;
        }


        /// <summary>
        /// Gets the folder name
        /// </summary>
        public string Name => handler.Name;

        /// <summary>
        /// Gets the folder path, relative to the server root
        /// </summary>
        public string ServerRelativeUrl => handler.ServerRelativeUrl;

        /// <summary>
        /// Gets the URL of the folder.
        /// </summary>
        public string AbsoluteUrl => handler.AbsoluteUrl;

        /// <summary>
        /// Gets the latest time the folder was modified.
        /// </summary>
        public string Modified => handler.Modified;

        /// <summary>
        /// Gets the creation time of this folder.
        /// If isDefaultAssociatedFileFolder is true, this time will be equal to associated entity creation time.
        /// </summary>
        public string Created => handler.Created;

        /// <summary>
        /// Gets a value that specifies the UniqueId of the folder.
        /// </summary>
        public Guid UniqueId => handler.UniqueId;

        /// <summary>
        /// REST mounting logs errors and completes normally, while object model mounting lets
        /// exceptions reach the caller.
        /// </summary>
        public Task MountAsync() => handler.MountAsync();

        /// <summary>
        /// Null when the folder was built with the context-only constructor.
        /// </summary>
        public SPItemCache Item => parentItem;

        public SPItemLite AsItemLite() => new SPItemLite(this);

        #region Handlers

        /// <summary>
        /// Fields default to null, and UniqueId to Guid.Empty, until MountAsync or LoadProperties
        /// sets them.
        /// </summary>
        private abstract class BaseHandler
        {
            protected internal string Name;
            protected internal string ServerRelativeUrl;
            protected internal string AbsoluteUrl;
            protected internal string UIVersionString;
            protected internal string Modified;
            protected internal string Created;
            protected internal Guid UniqueId;
            protected readonly SPFolderCache folder;
            protected readonly SPClaimsContext context;

            protected internal abstract Task MountAsync();

            protected BaseHandler(SPFolderCache folder)
            {
                this.folder = folder;
                this.context = folder.context;
            }
        }

        // For SharePoint REST API
        private sealed class RestHandler : BaseHandler, IHandler<XPathNavigator>
        {
            internal RestHandler(SPFolderCache folder) : base(folder) { }

            /// <summary>
            /// Sets only Name and ServerRelativeUrl; a failure is logged and leaves earlier values
            /// in place.
            /// </summary>
            public void LoadProperties(XPathNavigator document)
            {
                try
                {
                    Name = document.SelectSingleNode("d:Name", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
                    ServerRelativeUrl = document.SelectSingleNode("d:ServerRelativeUrl", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
                }
                catch (Exception ex)
                {
                    LogManager.Instance.WriteError(Guid.Empty,
                                                                            nameof(SPFolderCache) + "." + nameof(RestHandler),
                                                                            nameof(LoadProperties),
                                                                            ex.Message);
                }
            }

            protected internal override async Task MountAsync()
            {
                try
                {
                    // Information about folder
                    string itemFolderUrl = string.Format("{0}/_api/web/lists(guid'{1}')/Items({2})/folder",
                                                         folder.Item.ParentWeb.Url,
                                                         folder.Item.ContainingList.ID,
                                                         folder.Item.ID);

                    // A null document skips this block and leaves the name, path and ID fields
                    // unchanged, but the second request below is still sent.
                    var folderDocument = await folder.context.GetDocumentAsyncWithRetry(itemFolderUrl).ConfigureAwait(false);
                    if (folderDocument != null)
                    {
                        // If the reply holds several property blocks, each one overwrites the
                        // fields, so the last one wins.
                        foreach (XPathNavigator navigator in folderDocument.CreateNavigator().Select("//m:properties", SPClaimsContext.DefaultNamespaces))
                        {
                            Name = navigator.SelectSingleNode("d:Name", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
                            ServerRelativeUrl = navigator.SelectSingleNode("d:ServerRelativeUrl", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();

                            // The absolute URI escapes characters such as spaces as "%20", and
                            // UrlDecode turns them back, so "/sites/a/Shared Documents" ends as
                            // ".../sites/a/Shared Documents".
                            AbsoluteUrl = HttpUtility.UrlDecode(new Uri(new Uri(folder.Item.ContainingList.ParentWeb.Url), ServerRelativeUrl).AbsoluteUri);

                            var uniqueId = navigator.SelectSingleNode("//m:properties/d:UniqueId", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
                            if (string.IsNullOrWhiteSpace(uniqueId))
                            {
                                UniqueId = Guid.Empty;
                                // The warning is started in the background and not awaited, so
                                // mounting carries on with Guid.Empty.
                                Task.Run(() => LogManager.Instance.WriteWarning(Guid.Empty,
                                                                                  nameof(SPFolderCache) + "." + nameof(RestHandler),
                                                                                  nameof(MountAsync),
                                                                                  "No unique ID found", AbsoluteUrl));
                            }
                            else
                            {
                                // A value that is not a valid GUID throws here; the outer catch
                                // logs it, and the second request for version and times is then
                                // never sent.
                                UniqueId = new Guid(uniqueId);
                            }
                        }
                    }

                    // Information about folder item
                    string itemFolderItemUrl = string.Format("{0}/_api/Web/lists(guid'{1}')/Items({2})/folder/ListItemAllFields",
                                                             folder.Item.ParentWeb.Url,
                                                             folder.Item.ContainingList.ID,
                                                             folder.Item.ID);

                    var folderItemDocument = await folder.context.GetDocumentAsyncWithRetry(itemFolderItemUrl).ConfigureAwait(false);
                    if (folderItemDocument != null)
                    {
                        var folderItemNavigator = folderItemDocument.CreateNavigator();

                        // All three values are kept as the raw strings from the reply; none is
                        // parsed.
                        UIVersionString = folderItemNavigator.SelectSingleNode("//m:properties/d:OData__UIVersionString", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
                        Modified = folderItemNavigator.SelectSingleNode("//m:properties/d:Modified", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
                        Created = folderItemNavigator.SelectSingleNode("//m:properties/d:Created", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
                    }
                }
                catch (Exception ex)
                {
                    LogManager.Instance.WriteError(Guid.Empty,
                                                   nameof(SPFolderCache) + "." + nameof(RestHandler),
                                                   nameof(MountAsync),
                                                   ex.Message);
                }
            }
        }

        // For SharePoint Client Object Model (SP.WEB)
        private sealed class OMHandler : BaseHandler
        {
            internal OMHandler(SPFolderCache folder) : base(folder) { }

            /// <summary>
            /// Name, path and unique ID are awaited from the parent item, while the other values
            /// are read directly from it.
            /// </summary>
            protected internal override async Task MountAsync()
            {
                Name = await folder.parentItem.Name;
                ServerRelativeUrl = await folder.parentItem.ServerRelativeUrl;

                // Uses the same decode step as the REST handler so both give AbsoluteUrl in the
                // same form.
                AbsoluteUrl = HttpUtility.UrlDecode(new Uri(new Uri(folder.Item.ContainingList.ParentWeb.Url), ServerRelativeUrl).AbsoluteUri);
                Modified = folder.parentItem.Modified;
                Created = folder.parentItem.Created;
                UIVersionString = folder.parentItem.UIVersionString;

                UniqueId = await folder.parentItem.UniqueId;
            }
        }

        // For interface matching
        private interface IHandler<T> where T : class
        {
            void LoadProperties(T document);
        }
        #endregion
    }
}
