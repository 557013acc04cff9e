using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Pelvera.SharePoint.Core.Diagnostics;
using Pelvera.SharePoint.Core.Extensions;
using Pelvera.SharePoint.Core.ListManagement;
using Pelvera.SharePoint.Core.Utilities;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// This class exposes all Item related properties.
    /// </summary>
    public partial class SPItemCache
    {
        #region Fields

        private readonly HandlerBase _handler;
        private readonly SPClaimsContext _parentContext;
        private readonly SPListCache _parentList;
        private readonly SPWebCache _parentWeb;        
        private string _title = string.Empty;

        #endregion Fields 

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the SPItemCache class.
        /// </summary>
        /// <param name="spcontext"></param>
        private SPItemCache(SPClaimsContext spcontext)
        {
            _parentContext = spcontext;
            // The API type of the context decides the handler once. Every lazy property and method
            // below goes through this handler for the life of the item.
            if (_parentContext.ApiHandlerType == WebApiHandlerType.Rest)
            {
                _handler = new RestHandler(this);
            }
            else
            {
                _handler = new SoapHandler(this);
            }
        }
        /// <summary>
        /// Initializes a new instance of the SPItemCache class.
        /// </summary>
        /// <param name="spList"></param>
        /// <param name="id"></param>
        internal SPItemCache(SPListCache spList, string id) : this(spList.Context)
        {
            // The ID is set on the handler after the base constructor has created it, because the
            // ID property reads it from there.
            _handler.ID = id;
            _parentList = spList;
            _parentWeb = _parentList.ParentWeb;
        }
        /// <summary>
        /// Initializes a new instance of the SPItemCache class.
        /// </summary>
        /// <param name="spList"></param>
        /// <param name="properties"></param>
        internal SPItemCache(SPListCache spList, XPathNavigator properties) : this(spList.Context)
        {
            _parentList = spList;
            _parentWeb = spList.ParentWeb;
            (_handler as IPropertyLoader<XPathNavigator>).LoadProperties(properties);
        }
        /// <summary>
        /// Initializes a new instance of the SPItemCache class.
        /// </summary>
        /// <param name="spList"></param>
        /// <param name="properties"></param>
        internal SPItemCache(SPListCache spList, XmlNode properties) : this(spList.Context)
        {
            _parentList = spList;
            _parentWeb = spList.ParentWeb;
            (_handler as IPropertyLoader<XmlNode>).LoadProperties(properties);
        }

        #endregion Constructors 

        #region Properties
        /// <summary>
        /// Gets the raw value of the UIVersion property minus decimal point that can be directly passed in to a CAML query.
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static double GetUIVersion(string value)
        {
            // get the values
            // Split values
            double rawversionvalue = 0;

            // Every failure, including empty input, is logged and gives 0 instead of an exception,
            // so callers cannot tell "0" from bad input.
            try
            {
                if (string.IsNullOrWhiteSpace(value))
                {
                    TracerFactory.Logger.WriteError(Guid.Empty, "SPItemCache", "GetUIVersion", "Version string is empty");
                    return rawversionvalue;
                }

                // Only the first two dot-separated parts are read, and any further parts are
                // ignored. A part that is not an integer throws, so the method logs the error and
                // returns 0.
                string[] arrValue = value.Split('.');
                double majorValue = 0;
                double minorValue = 0;
                // Create the RAW value filter
                if (arrValue[0] != null)
                {
                    majorValue = Convert.ToInt64(arrValue[0]);
                }
                if (arrValue.Length > 1)
                {
                    minorValue = Convert.ToInt64(arrValue[1]);
                }
                // Major and minor parts are combined as major * 512 + minor. Example: "3.2" gives
                // 3 * 512 + 2 = 1538, and "1" with no minor gives 512.
                rawversionvalue = (majorValue * 512) + minorValue;
            }
            catch (Exception ex)
            {
                TracerFactory.Logger.WriteError(Guid.Empty, "SPItemCache", "GetUIVersion", ex.Message);
            }
            return rawversionvalue;
        }

        /// <summary>
        /// Returns true if the feature is supported in context.
        /// </summary>
        /// <param name="feature"></param>
        /// <returns></returns>
        public bool HasSupport(FeatureSupported feature)
        {
            bool isSupported = false;
            switch (feature)
            {
                case FeatureSupported.GetSharingInformation:
                    // Sharing information is reported as supported only for the REST handler.
                    // Every other feature value gives false.
                    isSupported = _parentContext.ApiHandlerType == WebApiHandlerType.Rest;
                    break;
            }
            return isSupported;
        }

        public Task<string> RoleAssignmentsSchemaXml
        {
            get
            {
                return _handler.roleAssignmentSchemaXml.Value;
            }
        }
        /// <summary>
        /// Gets the identifier of the item in the cache.
        /// </summary>
        public string ID
        {
            get
            {
                return _handler.ID;
            }
        }
        /// <summary>
        /// Gets the server relative URL of the item.
        /// </summary>
        public Task<string> ServerRelativeUrl
        {
            get
            {
                return _handler.serverRelativeUrl.Value;
            }
        }
        /// <summary>
        /// Gets the name of the item.
        /// </summary>
        public Task<string> Name
        {
            get
            {
                return _handler.itemName.Value;
            }
        }
        /// <summary>
        /// Gets the size of the item.
        /// </summary>
        public Task<long> Size
        {
            get
            {
                return _handler.size.Value;
            }
        }
        /// <summary>
        /// Gets the Global Unique Identifier (GUID) of the item, which is used to uniquely identify the item across the web.
        /// </summary>
        public Task<Guid> UniqueId
        {
            get
            {
                return _handler.uniqueId.Value;
            }
        }        
        /// <summary>
        /// Gets a collection of previous versions of the item.
        /// </summary>
        public Task<IList<SPItemVersionCache>> Versions
        {
            get
            {
                return _handler.versions.Value;
            }
        }
        /// <summary>
        /// Gets attachments to the item.
        /// </summary>
        public Task<IList<SPAttachmentCache>> Attachments
        {
            get
            {
                return _handler.attachments.Value;
            }
        }
        /// <summary>
        /// Gets the ID of the content type of the item.
        /// </summary>
        public string ContentTypeId
        {
            get
            {
                return _handler.contentTypeId;
            }
        }
        /// <summary>
        /// Gets creation date and time for the item.
        /// </summary>
        public string Created
        {
            get
            {
                return _handler.created;
            }
        }
        /// <summary>
        /// Gets the last time this item was modified.
        /// </summary>
        public string Modified
        {
            get
            {
                return _handler.modified;
            }
        }
        /// <summary>
        /// Gets the Filesystemobject type of the item.
        /// </summary>
        public string FSObjType
        {
            get
            {
                return _handler.fSObjType;
            }
        }
        /// <summary>
        /// Gets whether the item is a file or a folder.
        /// </summary>
        public bool IsFolder
        {
            get
            {
                return _handler.isFolder;
            }
        }
        /// <summary>
        /// Gets user ID of the user who last modified the item.
        /// 
        /// </summary>
        public string EditorId
        {
            get
            {
                return _handler.editorId;
            }
        }
        /// <summary>
        /// Gets the user object for the user who modified the item. Call the EditorId property to get the user ID.
        /// </summary>
        public Task<SPPrincipalCache> Editor
        {
            get
            {
                return _handler.editor.Value;
            }
        }
        /// <summary>
        /// Gets user ID of the user who created the item.
        /// </summary>
        public string AuthorId
        {
            get
            {
                return _handler.authorId;
            }
        }

        /// <summary>
        /// Gets the user object for the user who created the item. Call the AuthorId property to get the user ID.
        /// </summary>
        public Task<SPPrincipalCache> Author
        {
            get
            {
                return _handler.author.Value;
            }
        }
        /// <summary>
        /// Gets the title of the item. 
        /// </summary>
        public string Title
        {
            get
            {
                return _handler.title;
            }
        }
        /// <summary>
        /// Gets user friendly UI version of an item.
        /// </summary>
        public string UIVersion
        {
            get
            {
                return _handler.uiVersion;
            }
        }
        /// <summary>
        /// Gets user friendly UI version of an item.
        /// </summary>
        public string UIVersionString
        {
            get
            {
                return _handler.uiVersionString;
            }
        }
        /// <summary>
        /// Gets status of the item indexed by the moderation process. 
        /// </summary>
        public string ModerationStatus
        {
            get
            {
                return _handler.moderationStatus;
            }
        }
        /// <summary>
        /// Gets the content of the moderation comments.
        /// </summary>
        public string ModerationComments
        {
            get
            {
                return _handler.moderationComments;
            }
        }
        /// <summary>
        /// Gets whether the item has attachments.
        /// </summary>
        public bool HasAttachments
        {
            get
            {
                return _handler.hasAttachments;
            }
        }
        /// <summary>
        /// Get the URL to the item.
        /// </summary>
        public string ItemUrl
        {
            get
            {
                return _handler.itemUrl;
            }
        }
        /// <summary>
        /// Gets the list that contains the item.
        /// </summary>
        public SPListCache ContainingList
        {
            get
            {
                return _parentList;
            }
        }
        /// <summary>
        /// Gets the Web site that contains the item.
        /// </summary>
        public SPWebCache ParentWeb
        {
            get
            {
                return _parentWeb;
            }
        }
        /// <summary>
        /// Gets a Web services context.
        /// </summary>
        public SPClaimsContext Context
        {
            get
            {
                return _parentContext;
            }
        }
        #endregion Properties 

        #region Methods

        /// <summary>
        /// Gets a folder cache object that represents the folder corresponding to the file.
        /// </summary>
        /// <returns></returns>
        public Task<SPFolderCache> GetFolderCacheAsync()
        {
            return _handler.AsFolder();
        }
        public Task GetVersionAsync(Func<SPItemVersionCache, Task<bool>> action)
        {
            return _handler.GetVersionsAsync(action);
        }
        /// <summary>
        /// Returns a collection of pairs that represents the field metadata.
        /// </summary>
        /// <returns></returns>
        public Task<Dictionary<SPFieldCache, SPFieldValue>> GetMetadataAsync(IList<SPFieldCache> fields)
        {
            return _handler.GetItemPropertiesAsync(fields);
        }
        /// <summary>
        /// Instructs the system to ensure that the contents of the file are copied to the cache location.
        /// </summary>
        /// <returns></returns>
        public Task MountAsync()
        {
            return _handler.MountAsync();
        }
        /// <summary>
        /// Copies file contents through an asynchronous streaming read operation.
        /// </summary>
        /// <param name="stream"></param>
        /// <returns></returns>
        public Task<bool> CopyToAsync(Stream stream)
        {
            return _handler.CopyToAsync(stream);
        }
        public Task<Dictionary<SPFieldCache, SPFieldValue>> ItemProperties {
            get
            {
                return _handler.itemProperties.Value;
            }
        }
        /// <summary>
        /// Returns true if the file has unique permissions.
        /// </summary>
        public Task<bool> IsUnique
        {
            get
            {
                return _handler.isUnique.Value;
            }
        }
        /// <summary>
        /// Returns item properties as xml string.
        /// </summary>
        public Task<string> ItemPropertiesXml
        {
            get
            {
                // Unlike the lazy properties, this runs a new load on every read.
                return _handler.GetItemPropertiesXmlAsync();
            }
        }
        public string RelatedItems
        {
            get
            {
                return _handler.relatedItems;
            }
        }

        /// <summary>
        /// Returns item properties of all versions as xml nodes.
        /// </summary>
        /// <returns></returns>
        public Task GetItemVersionProperties(Func<XmlNode, XmlElement, SPFieldCache, Task<bool>> action)
        {
            return _handler.GetItemVersionPropertiesAsync(action);
        }
        /// <summary>
        /// Gets the list of SPRole of the item.
        /// </summary>
        public Task<List<SPRoleCache>> Roles
        {
            get
            {
                // Each read starts a new role load, and the result is not cached.
                return _handler.GetRolesAsyncUsingCsom();
            }
        }
        /// <summary>
        /// Gets the list of SPRole of the item.
        /// </summary>
        public Task<List<SPRoleCache>> RolesUsingAccessToken
        {
            get
            {
                return _handler.GetRolesAsyncUsingAccessTokenAsync();
            }
        }

        /// <summary>
        /// Gets the sharing link permissions of the item.
        /// </summary>
        public Dictionary<string,string> GetSharingLinks()
        {
            return _handler.GetSharingLinks();
        }
        #endregion Methods 
        #region Nested Classes

        abstract partial class HandlerBase
        {
            /// <summary>
            /// These plain fields are filled by the concrete handler when properties are loaded.
            /// They hold their default values until then.
            /// </summary>
            protected internal string title;
            protected internal string ID;
            protected internal string fileRef;
            protected internal string itemUrl;
            protected internal string fileLeafRef;

            #region Fields

            protected readonly SPItemCache parentProp;
            protected readonly SPClaimsContext _spContext;
            protected internal readonly AsyncLazy<string> itemName;
            protected internal readonly AsyncLazy<long> size;
            protected internal readonly AsyncLazy<string> serverRelativeUrl;
            protected internal readonly AsyncLazy<Guid> uniqueId;
            protected internal readonly AsyncLazy<IList<SPItemVersionCache>> versions;
            protected internal readonly AsyncLazy<bool> isUnique;
            protected internal readonly AsyncLazy<IList<SPAttachmentCache>> attachments;
            protected internal readonly AsyncLazy<Dictionary<SPFieldCache, SPFieldValue>> itemProperties;
            protected internal readonly AsyncLazy<string> roleAssignmentSchemaXml;
            protected internal readonly AsyncLazy<SPPrincipalCache> author;
            protected internal readonly AsyncLazy<SPPrincipalCache> editor;                       
            protected internal long docid;
            protected internal string parentGuid;
            protected internal string editorId;
            protected internal string authorId;
            protected internal string moderationStatus;
            protected internal string moderationComments;
            protected internal string contentTypeId;
            protected internal bool hasAttachments;
            protected internal string fileDirRef;
            protected internal string created;
            protected internal string modified;
            protected internal string uiVersionString;
            protected internal string relatedItems;
            protected internal string uiVersion;
            protected internal string fSObjType;
            protected internal bool isFolder;
            protected internal Guid ViewGuid;
            protected long _objcls;            
            #endregion Fields 

            #region Constructors
            protected abstract Task<string> GetRoleAssignmentsSchemaXmlAsync();
            protected internal abstract Task MountAsync();
            protected internal abstract Task<bool> CopyToAsync(Stream stream);
            protected internal abstract Task<SPFolderCache> AsFolder();
            protected abstract Task<bool> DoesHaveUniquePermissionsAsync();
            protected internal abstract Task<string> GetFileNameAsync();
            protected internal abstract Task<long> GetFileSizeAsync();
            protected internal abstract Task<string> GetServerRelativeUrlAsync();
            protected internal abstract Task<Guid> GetUniqueIdAsync();
            protected internal abstract Task GetVersionsAsync(Func<SPItemVersionCache, Task<bool>> action);
            protected abstract Task<Dictionary<SPFieldCache, SPFieldValue>> GetMetadataAsync(IList<SPFieldCache> fields = null);
            protected abstract Task<string> GetItemPropertiesXmlAsync(IList<SPFieldCache> fields = null);
            protected abstract Task<IList<SPAttachmentCache>> GetAttachmentsAsync();
            protected HandlerBase(SPItemCache parent)
            {
                parentProp = parent;
                _spContext = parent._parentContext;

                // Each lazy value is published once, and LazyThreadSafetyMode.PublicationOnly lets
                // concurrent first callers each run the loader while only one result is kept. A
                // loader can therefore run more than once and should have no side effects that
                // must happen only once.
                isUnique = new AsyncLazy<bool>(() =>
                {
                    return DoesHaveUniquePermissionsAsync();
                }, LazyThreadSafetyMode.PublicationOnly);
                itemName = new AsyncLazy<string>(async () =>
                {
                    return await GetFileNameAsync();
                }, LazyThreadSafetyMode.PublicationOnly);
                size = new AsyncLazy<long>(async () =>
                {
                    return await GetFileSizeAsync();
                }, LazyThreadSafetyMode.PublicationOnly);
                versions = new AsyncLazy<IList<SPItemVersionCache>>(async () =>
                {
                    return await GetVersionCollectionAsync();
                }, LazyThreadSafetyMode.PublicationOnly); 
                serverRelativeUrl = new AsyncLazy<string>(async () =>
                {
                    return await GetServerRelativeUrlAsync();
                }, LazyThreadSafetyMode.PublicationOnly);
                uniqueId = new AsyncLazy<Guid>(async () =>
                {
                    return await GetUniqueIdAsync();
                }, LazyThreadSafetyMode.PublicationOnly); 
                attachments = new AsyncLazy<IList<SPAttachmentCache>>(async () =>
                {
                    return await GetAttachmentsAsync();
                }, LazyThreadSafetyMode.PublicationOnly);
                itemProperties = new AsyncLazy<Dictionary<SPFieldCache, SPFieldValue>>(async () =>
                {
                    return await GetMetadataAsync();
                }, LazyThreadSafetyMode.PublicationOnly);
                roleAssignmentSchemaXml = new AsyncLazy<string>(async () =>
                {
                    return await GetRoleAssignmentsSchemaXmlAsync();
                }, LazyThreadSafetyMode.PublicationOnly);
                // authorId and editorId are read when the lazy value is first evaluated, not here,
                // so they must be set by LoadProperties or the handler before Author or Editor is
                // awaited.
                author = new AsyncLazy<SPPrincipalCache>(async () =>
                {
                    return await GetPrincipalAsync(authorId);                   
                }, LazyThreadSafetyMode.PublicationOnly);
                editor = new AsyncLazy<SPPrincipalCache>(async () =>
                {
                    return await GetPrincipalAsync(editorId);

                }, LazyThreadSafetyMode.PublicationOnly);
            }
            #endregion Constructors 

            #region Methods

            protected internal virtual Dictionary<string,string> GetSharingLinks()
            {
                Dictionary<string, string> result = new Dictionary<string, string>();
                try
                {
                    using ( ClientContext ctx = this._spContext.CreateClientContext(this.parentProp.ParentWeb.Url))
                    {
                        ClientRuntimeContext clientContext = ctx;
                        ListItem item = ctx.Web.Lists.GetById(this.parentProp.ContainingList.ID).GetItemById(this.parentProp.ID);
                        clientContext.Load(item);
                        ctx.ExecuteQueryWithIncrementalRetry(4, 80);

                        // The sharing information is requested only after the item has loaded,
                        // because it needs the item from the first round trip. Both queries are
                        // executed with the same retry settings.
                        ObjectSharingInformation sharingInformation = ObjectSharingInformation.GetObjectSharingInformation(ctx, item, false,true, false, true, true, true, true);                        
                        ClientRuntimeContext context = ctx;
                        context.Load(sharingInformation);
                        ctx.ExecuteQueryWithIncrementalRetry(4,80);
                        foreach (SharingLinkInfo info in sharingInformation.SharingLinks)
                        {
                            // The link kind is used as the key, so only the first link of each
                            // kind is kept and later links of that kind are skipped. A null URL is
                            // stored as "".
                            if (!result.ContainsKey(info.LinkKind.ToString()))
                            {
                                result.Add(info.LinkKind.ToString(), info.Url == null ? "" : info.Url);
                            }
                        }

                    }
                }
                catch (Exception ex)
                {
                    // On any failure the error is logged with the list id and both web URLs, and
                    // the method still returns the dictionary, which may be partial or empty.
                    TracerFactory.Logger.WriteError(this.parentProp.ContainingList.ID, "SPItemCache.HandlerBase", "GetSharingLinks",
                        this.parentProp.ParentWeb.Url, _spContext.Web.Url, ex.Message);
                }
                return result;
            }      

            public bool TryParse(string value, out DateTime result)
            {
                try
                {
                    if (!string.IsNullOrEmpty(value))
                    {
                        // Blocks on the web's LocaleId task. An unknown locale id throws here and
                        // is reported as a failed parse.
                        CultureInfo cultureInfo = new CultureInfo(this.parentProp.ContainingList.ParentWeb.LocaleId.Result, false);

                        // Parsing goes through three cultures in order: the web's locale, then the
                        // current culture, then the invariant culture. Both culture-aware attempts
                        // assume UTC and return UTC, while the invariant fallback uses neither
                        // style, so its Kind can differ.
                        if (!DateTime.TryParse(value, cultureInfo,
                            DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out result) &&
                            !DateTime.TryParse(value, CultureInfo.CurrentCulture,
                            DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out result))
                        {
                            // DateTime.Parse throws on text it cannot read. The catch below then
                            // turns this into a false return with MinValue.
                            result = DateTime.Parse(value, CultureInfo.InvariantCulture);
                            if (result == DateTime.MinValue)
                            {
                                result = Convert.ToDateTime(value, CultureInfo.InvariantCulture);
                            }
                        }

                        // The method returns true whenever no exception is thrown, including after
                        // the invariant fallback.
                        return true;
                    }
                    else
                    {
                        result = DateTime.MinValue;
                        return false;
                    }
                }
                catch (Exception ex)
                {
                    result = DateTime.MinValue;
                    TracerFactory.Logger.WriteError(Guid.Empty, "SPItemCache", "TryParse", ex.Message, ex.StackTrace);
                    return false;
                }
            }

            protected string[] SplitNonStringLiteral(string value)
            {
                if (IsComplexString(value) == true)
                {
                    return SplitComplexStringLiteral(value);
                }
                else
                {
                    // Plain text is split on single ';' and empty entries are removed, so ";;a;"
                    // gives just "a". Throws when value is null.
                    return value.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                }
            }
            protected bool IsComplexString(string value)
            {
                // Only text that both starts and ends with ";#" counts as delimited. Throws when
                // value is null.
                return value.StartsWith(";#") && value.EndsWith(";#");
            }
            protected string[] SplitComplexStringLiteral(string value)
            {
                string outputString = string.Empty;
                List<string> lstString = new List<string>();

                StringBuilder stringBuffer = new StringBuilder();

                // Splitting on ";#" with StringSplitOptions.None keeps empty pieces, so the
                // leading and trailing markers yield empty strings that are dropped later by the
                // whitespace check. A piece ending in ';' came from a literal ";;#" style escape,
                // so it is glued back with '#' to the next piece instead of ending an entry.
                string[] values = value.Split(new[] { ";#" }, StringSplitOptions.None);

                foreach (var str in values)
                {
                    try
                    {
                        // A piece ending in ';' is only part of one value, so the "#" removed by
                        // the split is restored and the text stays in the buffer until a piece
                        // without a trailing ';' completes it. Example: ";#a;;#b;#c;#" splits into
                        // "", "a;", "#b", "c", "" and gives "a;##b" and "c".
                        if (str.EndsWith(";"))
                        {
                            stringBuffer.AppendFormat("{0}#", str);
                        }
                        else
                        {
                            stringBuffer.Append(str);

                            outputString = stringBuffer.ToString();
                            if (!string.IsNullOrWhiteSpace(outputString))
                            {
                                lstString.Add(outputString);
                            }
                            stringBuffer.Clear();
                        }
                    }
                    catch (Exception ex)
                    {
                        TracerFactory.Logger.WriteError(Guid.Empty, "SPItemCache", "SplitComplexStringLiteral", value, ex.Message);
                    }
                }

                // Flushes a value still held in the buffer when the last piece ended in ';', so
                // trailing text is not lost.
                outputString = stringBuffer.ToString();
                if (!string.IsNullOrWhiteSpace(outputString))
                {
                    lstString.Add(outputString);
                }
                return lstString.ToArray();
            }

            #endregion Methods 
        }
        #endregion Nested Classes
    }
}
