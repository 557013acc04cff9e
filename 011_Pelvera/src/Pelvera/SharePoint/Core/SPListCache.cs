using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.Utilities;
using Pelvera.Windows.Logging;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Caches one list's settings read from the server as XML documents. Call MountAsync before
    /// reading any list property, because every property getter dereferences a navigator that only
    /// MountAsync assigns.
    /// </summary>
    public partial class SPListCache : IListSettings
    {
        private readonly AsyncLazy<bool> _uniquePermissionInitializer;
        private XPathNavigator _listPropertiesNavigator;
        private XPathNavigator _listRootFolderPropertiesNavigator;
        private readonly SPClaimsContext _context;
        private readonly SPWebCache _parentWeb;
        private readonly Guid _listID;

        public SPListCache(SPClaimsContext context, SPWebCache parentWeb, Guid listID)
        {
            _context = context;
            _parentWeb = parentWeb;
            _listID = listID;
            CachedFields = new List<SPFieldCache>();
            CachedViews = new List<SPViewCache>();
            CachedContentTypes = new List<SPContentTypeCache>();
            MappingMessage = string.Empty;
            // PublicationOnly means concurrent first reads may each run CheckUniquePermission, and
            // the first result to finish is kept. With this mode a faulted run is not stored, so a
            // later read tries again.
            _uniquePermissionInitializer = new AsyncLazy<bool>(() => CheckUniquePermission(), LazyThreadSafetyMode.PublicationOnly);
        }

        /// <summary>
        /// Determines whether list has unique permission from its site
        /// </summary>
        public Task<bool> HasUniquePermission
        {
            get
            {
                return _uniquePermissionInitializer.Value;
            }
        }


        /// <summary>
        /// Gets the list id.
        /// </summary>
        /// <value>
        /// List id
        /// </value>
        public Guid ID
        {
            get
            {
                return _listID;
            }
        }

        /// <summary>
        /// Gets the parent site.
        /// </summary>
        /// <value>
        /// The parent site.
        /// </value>
        public SPWebCache ParentWeb
        {
            get
            {
                return _parentWeb;
            }
        }

        /// <summary>
        /// Gets the context.
        /// </summary>
        /// <value>
        /// The context.
        /// </value>
        internal SPClaimsContext Context
        {
            get
            {
                return _context;
            }
        }

        /// <summary>
        /// Checks the unique permission.
        /// </summary>
        /// <returns></returns>
        private async Task<bool> CheckUniquePermission()
        {
            // The list document is requested with ParentWeb.Url, while MountAsync and the cache
            // methods use the trimmed ServerRelativeUrl.
            XPathDocument document = await Context.GetDocumentAsyncWithRetry(string.Format(SPServices.List, ParentWeb.Url, ID));
            XPathNavigator navigator = document.CreateNavigator();
            // The list has unique permissions only when RoleAssignmentScopeUrl parses to this
            // list's own ID. A missing attribute throws a NullReferenceException, and a value that
            // is not a GUID throws a FormatException, both from inside the awaited task.
            Guid ancestorId = new Guid(navigator.SelectSingleNode("list/@RoleAssignmentScopeUrl", SPClaimsContext.DefaultNamespaces).Value);
            if (ancestorId == ID)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Mounts the list asynchronous.
        /// </summary>
        /// <returns></returns>
        public async Task MountAsync()
        {
            try
            {
                // Both property requests start before the field, view and content type caches run,
                // so all five requests are in flight together.
                Task<XPathDocument> listDocumentTask = _context.GetDocumentAsyncWithRetry(string.Format(SPServices.Lists, _parentWeb.ServerRelativeUrl.TrimEnd('/'), _listID));
                Task<XPathDocument> listFolderDocumentTask = _context.GetDocumentAsyncWithRetry(string.Format(SPServices.ListRootFolder, _parentWeb.ServerRelativeUrl.TrimEnd('/'), _listID));
                // The three Boolean results are collected but never examined. A cache that fails
                // only logs, and mounting still goes on to read the list properties.
                bool[] results = await Task.WhenAll(CacheFieldsAsync(), CacheViewsAsync(), CacheContentTypesAsync()).ConfigureAwait(continueOnCapturedContext: false);
                // A failure in either property request is rethrown here, logged below and passed
                // on to the caller of MountAsync.
                await Task.WhenAll(listDocumentTask, listFolderDocumentTask).ConfigureAwait(continueOnCapturedContext: false);
                XPathNavigator listDocumentNavigator = listDocumentTask.Result.CreateNavigator();
                _listPropertiesNavigator = listDocumentNavigator.SelectSingleNode("List", SPClaimsContext.DefaultNamespaces);

                XPathNavigator listFolderDocumentNavigator = listFolderDocumentTask.Result.CreateNavigator();
                _listRootFolderPropertiesNavigator = listFolderDocumentNavigator.SelectSingleNode("List", SPClaimsContext.DefaultNamespaces);
            }
            catch (AggregateException ae)
            {
                // Every inner exception counts as handled, so an AggregateException does not
                // escape MountAsync. Only HttpRequestException instances are logged, and all
                // others are dropped without a record.
                ae.Handle(x =>
            {
                if (x is HttpRequestException)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPListCache", "MountAsync", new string[]
                    {
                        x.Message
                    });
                }
                return true;
            });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPListCache", "MountAsync", ex.Message);
                throw;
            }
        }

        /// <summary>
        /// Caches list content types asynchronous.
        /// </summary>
        /// <returns></returns>
        private async Task<bool> CacheContentTypesAsync()
        {
            bool result = true;
            try
            {
                // If fetching or parsing fails, the error goes to WriteLine rather than
                // WriteError, and the method returns false with no content types added.
                var contentTypesDocument = await _context.GetDocumentAsyncWithRetry(string.Format(SPServices.ListContentTypes, _parentWeb.ServerRelativeUrl.TrimEnd('/'), _listID));
                var contentTypesNavigator = contentTypesDocument.CreateNavigator();
                var contentTypesIterator = contentTypesNavigator.Select("List", SPClaimsContext.DefaultNamespaces);
                foreach (XPathNavigator navigator in contentTypesIterator)
                {
                    try
                    {
                        // A content type that cannot be built is logged and skipped, and the
                        // remaining ones are still cached.
                        CachedContentTypes.Add(new SPContentTypeCache(this, navigator));
                    }
                    catch (Exception ex)
                    {
                        result = false;
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPListCache", "CacheContentTypesAsync", ex.Message);


                    }
                }
            }
            catch (Exception ex)
            {
                result = false;
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "SPListCache", "CacheContentTypesAsync", ex.Message);
            }
            return result;
        }


        /// <summary>
        /// Caches an instance of SPView class for each view in the list 
        /// </summary>
        /// <returns></returns> 
        private async Task<bool> CacheViewsAsync()
        {
            bool result = true;
            try
            {
                // This follows the same rule as the content types: a fetch failure leaves
                // CachedViews empty, and a single bad view is skipped.
                var viewsDocument = await _context.GetDocumentAsyncWithRetry(string.Format(SPServices.ListViews, _parentWeb.ServerRelativeUrl.TrimEnd('/'), _listID));
                var viewsNavigator = viewsDocument.CreateNavigator();
                var viewsIterator = viewsNavigator.Select("List", SPClaimsContext.DefaultNamespaces);
                foreach (XPathNavigator navigator in viewsIterator)
                {
                    try
                    {
                        CachedViews.Add(new SPViewCache(this, navigator));
                    }
                    catch (Exception ex)
                    {
                        result = false;
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPListCache", "CacheViewsAsync", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                result = false;
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "SPListCache", "CacheViewsAsync", ex.Message);
            }

            return result;
        }

        /// <summary>
        /// Caches an instance of SPField class for each SPField in the SPList 
        /// </summary>
        /// <returns></returns>
        private async Task<bool> CacheFieldsAsync()
        {
            bool result = true;
            try
            {
                // ConfigureAwait(false) is used here, while the views and content type caches
                // resume on the captured context.
                var fieldsDocument = await _context.GetDocumentAsyncWithRetry(string.Format(SPServices.ListFields, _parentWeb.ServerRelativeUrl.TrimEnd('/'), _listID)).ConfigureAwait(continueOnCapturedContext: false);
                var fieldsNavigator = fieldsDocument.CreateNavigator();
                var fieldsIterator = fieldsNavigator.Select("List", SPClaimsContext.DefaultNamespaces);
                while (fieldsIterator.MoveNext())
                {
                    try
                    {
                        SPFieldCache item = new SPFieldCache(this, fieldsIterator.Current);
                        // These two fields are given fixed display names before they are stored,
                        // so anything that looks them up later sees the overridden names.
                        if (item.InternalName == "LinkTitleNoMenu")
                        {
                            item.DisplayName = "Title1";
                        }
                        if (item.InternalName == "_CopySource")
                        {
                            item.DisplayName = "Copy Source";
                        }
                        CachedFields.Add(item);
                        // The entry is built inside the delegate, so the item is formatted with
                        // ToString only when tracing is enabled.
                        LogService.Trace(delegate
                        {
                            LogService.ActiveLogWriter.WriteLine(Guid.Empty, "SPListCache", "CacheField", item.ToString());
                        });
                    }
                    catch (Exception ex)
                    {
                        result = false;
                        LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPListCache", "CacheField", ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                result = false;
                LogService.ActiveLogWriter.WriteLine(Guid.Empty, "SPListCache", "CacheField", ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Gets the SPField from the list by the given field id
        /// </summary>
        /// <param name="fieldId">The id of the field.</param>
        /// <returns></returns>  
        internal SPFieldCache GetFieldById(string fieldId)
        {
            // Search the field in the current cache and return the result
            return CachedFields.FirstOrDefault((m => m.ID == fieldId));
        }

        /// <summary>
        /// Gets the SPField from the list by the given internal name.
        /// </summary>
        /// <param name="internalName">The internal name of the field.</param>
        /// <returns></returns> 
        internal SPFieldCache GetFieldByInternalName(string internalName)
        {
            // Search the field in the current cache and return the result
            return CachedFields.FirstOrDefault((m => m.InternalName == internalName));
        }


        /// <summary>
        /// Gets or sets the cached views.
        /// </summary>
        public List<SPViewCache> CachedViews { get; private set; }

        /// <summary>
        /// Gets or sets the cached content types.
        /// </summary>
        public List<SPContentTypeCache> CachedContentTypes { get; private set; }

        /// <summary>
        /// Gets or sets the cached fields.
        /// </summary>
        public List<SPFieldCache> CachedFields { get; private set; }

        /// <summary>
        /// Gets or sets the mapping message.
        /// </summary>
        internal string MappingMessage { get; private set; }

        /// <summary>
        /// Formats the message.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <param name="values">The name of the inner items.</param> 
        protected string FormatMessage(string message, IEnumerable<string> values)
        {
            // For example, the values "A" and "B" with the message "failed" produce "A", then a
            // new line, then "B: failed".
            return string.Format("{0}: {1}", string.Join(Environment.NewLine, values), message);
        }


        /// <summary>
        /// Updates the choice fields asynchronously with new choice values.
        /// </summary>
        /// <returns></returns>
        internal async Task UpdateChoiceFieldsAsync()
        {
            try
            {
                SPClaimsContext.ContextInformation information = await this._context.GetContextInformationAsync().ConfigureAwait(continueOnCapturedContext: false);
                // A null context or a blank digest is logged as an error and not thrown, so the
                // caller cannot tell success from failure.
                if (information == null || string.IsNullOrWhiteSpace(information.FormDigestValue))
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPListCache", "GetContextInformationAsync", "Form Digest Value is not available.");
                }
            }
            catch (AggregateException ae)
            {
                ae.Handle(x =>
            {
                if (x is HttpRequestException)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPListCache", "GetContextInformationAsync", x.Message);
                }
                return true;
            });
            }
            catch (Exception ex)
            {
                LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPListCache", "GetContextInformationAsync", ex.Message);
            }
        }

        /// <summary>
        /// Gets the version control supporting value for the list.
        /// </summary>
        public bool EnableVersioning
        {
            get
            {
                // EnsureAvailability is given a label naming the attribute, which it can use in
                // any error it reports.
                return _listPropertiesNavigator.SelectSingleNode("List/@EnableVersioning", SPClaimsContext.DefaultNamespaces).EnsureAvailability("List: EnableVersioning").ValueAsBoolean;
            }
        }

        /// <summary>
        /// Gets the type of the base.
        /// </summary>
        /// <value>
        /// The type of the template.
        /// </value>
        public SPListTemplateType BaseTemplate
        {
            get
            {
                // The integer is cast directly to the enum, so a template value with no named
                // member still produces a value.
                return (SPListTemplateType)_listPropertiesNavigator.SelectSingleNode("List/@BaseTemplate", SPClaimsContext.DefaultNamespaces).EnsureAvailability("List: BaseTemplate").ValueAsInt;
            }
        }

        /// <summary>
        /// Gets the type of the base.
        /// </summary>
        /// <value>
        /// The type of the base.
        /// </value>
        public SPBaseType BaseType
        {
            get
            {
                return (SPBaseType)_listPropertiesNavigator.SelectSingleNode("List/@BaseType", SPClaimsContext.DefaultNamespaces).EnsureAvailability("List: BaseType").ValueAsInt;
            }
        }

        /// <summary>
        /// Gets a value indicating whether [enable minor versions].
        /// </summary>
        public bool EnableMinorVersions
        {
            get
            {
                return _listPropertiesNavigator.SelectSingleNode("List/@EnableMinorVersions", SPClaimsContext.DefaultNamespaces).EnsureAvailability("List: EnableMinorVersions").ValueAsBoolean;
            }
        }

        /// <summary>
        /// Gets the parent web URL.
        /// </summary>
        /// <value>
        /// The parent web URL.
        /// </value>
        public string ParentWebUrl
        {
            get
            {
                return _listPropertiesNavigator.SelectSingleNode("List/@ParentWebUrl", SPClaimsContext.DefaultNamespaces).EnsureAvailability("List: ParentWebUrl").Value;
            }
        }

        /// <summary>
        /// Gets the item count.
        /// </summary>
        /// <value>
        /// The item count.
        /// </value>
        public int ItemCount
        {
            get
            {
                return _listPropertiesNavigator.SelectSingleNode("List/@ItemCount", SPClaimsContext.DefaultNamespaces).EnsureAvailability("List: ItemCount").ValueAsInt;
            }
        }

        /// <summary>
        /// Gets the last item modified date.
        /// </summary>
        /// <value>
        /// The last item modified date.
        /// </value>
        public string LastItemModifiedDate
        {
            get
            {
                return _listPropertiesNavigator.SelectSingleNode("List/@LastItemModifiedDate", SPClaimsContext.DefaultNamespaces).EnsureAvailability("List: LastItemModifiedDate").Value;
            }
        }

        /// <summary>
        /// Gets the list total size.
        /// </summary>
        /// <returns></returns>
        internal long TotalSize()
        {
            long TotalSize = 0;
            Task.Run(async () =>
            {
                try
                {
                    // Unlike MountAsync, the server-relative URL is not trimmed here, so a
                    // trailing slash stays in the request.
                    var itemsDocument = await _context.GetDocumentAsyncWithRetry(string.Format(SPServices.Items, _parentWeb.ServerRelativeUrl, _listID)).ConfigureAwait(continueOnCapturedContext: false);
                    var itemsNavigator = itemsDocument.CreateNavigator();
                    var itemsIterator = itemsNavigator.Select("List", SPClaimsContext.DefaultNamespaces);
                    while (itemsIterator.MoveNext())
                    {
                        try
                        {
                            int fsobjectType = itemsIterator.Current.SelectSingleNode("Item/@FSObjType", SPClaimsContext.DefaultNamespaces).ValueAsInt;
                            int Id = itemsIterator.Current.SelectSingleNode("Item/@ID", SPClaimsContext.DefaultNamespaces).ValueAsInt;
                            // An FSObjType of 1 is skipped, so only entries of other types cost a
                            // per-item request and add to the sum.
                            if (fsobjectType != 1)
                            {
                                var doc = await _context.GetDocumentAsyncWithRetry(string.Format(SPServices.Item, _parentWeb.ServerRelativeUrl, _listID, Id)).ConfigureAwait(continueOnCapturedContext: false);
                                var fileNavigator = doc.CreateNavigator();
                                var fileIterator = fileNavigator.SelectSingleNode("List", SPClaimsContext.DefaultNamespaces);
                                // The value is read as a long from FileSizeDisplay. A missing node
                                // or a non-numeric value throws, and only that item is logged and
                                // left out of the sum.
                                long size = fileIterator.SelectSingleNode("Item/File/@FileSizeDisplay", SPClaimsContext.DefaultNamespaces).ValueAsLong;
                                // The items are awaited one at a time, so this addition never runs
                                // concurrently.
                                TotalSize += size;
                            }
                        }
                        catch (Exception ex)
                        {
                            LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPListCache", "TotalSize", ex.Message);
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogService.ActiveLogWriter.WriteError(Guid.Empty, "SPListCache", "TotalSize", ex.Message);
                }
            }).Wait();
            return TotalSize;
        }

        /// <summary>
        /// Gets the list title.
        /// </summary>
        /// <value>
        /// The list title.
        /// </value>
        public string Title
        {
            get
            {
                return _listPropertiesNavigator.SelectSingleNode("List/@Title", SPClaimsContext.DefaultNamespaces).EnsureAvailability("List: Title").Value;
            }
        }

        /// <summary>
        /// Gets the list root folder relative URL.
        /// </summary>
        /// <value>
        /// The list root folder relative URL.
        /// </value>
        public string ServerRelativeUrl
        {
            get
            {
                // This is read from the root folder document, not from the list document used by
                // the other properties.
                return _listRootFolderPropertiesNavigator.SelectSingleNode("List/@ServerRelativeUrl", SPClaimsContext.DefaultNamespaces).EnsureAvailability("List: ServerRelativeUrl").Value;
            }
        } 
    }
}
