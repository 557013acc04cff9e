// The destination library of an import task as the runner names it (TaskRunner.MetadataRuleRows: Pelvera.SharePoint.Lists.List; its
// _list) and as ListDetailsCache reads it, and the library's fields (missing from the first commit): a task's target
// library with the fields its mapping is checked against, over SharePoint's client library (in this build the stand-in
// in stubs/Microsoft.SharePoint.Client).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    /// <summary>A task's target library.</summary>
    public partial class List
    {
        private readonly SP.List _list;
        private ReadOnlyCollection<ListField> _fields;

        /// <param name="list">The library.</param>
        /// <param name="taskLibraryId">The name under which the task's library activities are recorded.</param>
        public List(SP.List list, string taskLibraryId)
        {
            _list = list;
            TaskLibraryId = taskLibraryId;
        }

        /// <summary>The web the library was found in (TargetWeb.RetrieveListReference and its kin).</summary>
        public TargetWeb Web { get; internal set; }

        // The web under the names the runner's versions ask for it (TaskRunner.TaxonomyAndContentType, CreatedByAndFolderApproval, FolderSystemMetadata, FileImportConditions, FieldsAndBusinessData: site, owner, provider …).
        public TargetWeb GetWeb() { return Web; }
        public TargetWeb GetParentWeb() { return Web; }
        public TargetWeb GetSite() { return Web; }
        public TargetWeb GetOwnerSiteOrWeb() { return Web; }
        public TargetWeb GetSiteDetails() { return Web; }
        public TargetWeb Provider => Web;

        public string GetWebUrl()
        {
            return Web.TargetWebURL;
        }

        /// <summary>The web under the name TaskRunner.TargetConnectAndMigration reads its URL by.</summary>
        public TargetWeb ParentList => Web;

        /// <summary>The server-relative URL of the library's web ("/" for a root web).</summary>
        public string DirPath => _list.ParentWeb.ServerRelativeUrl;

        internal string WebServerRelativeUrl => _list.ParentWeb.ServerRelativeUrl.TrimEnd('/');

        /// <summary>Whether the library's items are read afresh rather than from the run's caches (the drop-off library).</summary>
        public bool IsCacheBypassed { get; private set; }

        public void ByPassCache(bool bypass)
        {
            IsCacheBypassed = bypass;
        }

        /// <summary>The library's root folder.</summary>
        public RemoteFolder RootFolder => new RemoteFolder(this, RootFolderServerRelativeUrl);

        /// <summary>The folder at a path relative to the library's web ("Docs/F1"); it need not exist yet.</summary>
        public RemoteFolder TargetFolderLocation(string siteRelativePath)
        {
            return new RemoteFolder(this, WebServerRelativeUrl + "/" + siteRelativePath.Trim('/'));
        }

        /// <summary>The folder named <paramref name="folderName"/> at <paramref name="relativeUrl"/> (relative to the web):
        /// the folder steps (FolderProcess) create it when it is missing.</summary>
        public RemoteFolder GetOrCreateFolder(string folderName, string relativeUrl, bool checkExistence)
        {
            RemoteFolder folder = TargetFolderLocation(relativeUrl);
            if (checkExistence)
                folder.ResetStatus();
            return folder;
        }

        public RemoteFolder Createfolder(string folderName, string relativeUrl, bool checkExistence)
        {
            return GetOrCreateFolder(folderName, relativeUrl, checkExistence);
        }

        /// <summary>The key the run's library caches are kept under (TaskRunner.TargetConnectAndMigration adds them by ServerRelativeUrl,
        /// TaskRunner.Main reads them by Url).</summary>
        public string Url => ServerRelativeUrl;

        public bool EnableVersioning => _list.EnableVersioning;

        public bool EnableMinorVersions => _list.EnableMinorVersions;

        public bool ForceCheckout => _list.ForceCheckout;

        /// <summary>The library's web (TaskRunner.Main: Site).</summary>
        public TargetWeb Site => Web;

        public Pelvera.SharePoint.Remoting.RequestManagement.SPRequestManager GetRequestManager()
        {
            return Web.RequestManager;
        }

        // The library under the call forms TaskRunner.FileAndUpdateProcess uses (DestinationList).
        public string GetPath() { return GetUrl(); }
        public bool IsVersioningEnabled() { return _list.EnableVersioning; }
        public string DestinationLocation => GetUrl();
        public Pelvera.SharePoint.Remoting.RequestManagement.SPRequestManager RequestManager => Web.RequestManager;

        /// <summary>The library's root folder as a URL relative to the web ("Docs").</summary>
        public string GetRootFolder()
        {
            return SiteRelativeUrl;
        }

        /// <summary>The library's fields (TaskRunner.FieldsAndBusinessData names them so).</summary>
        public ReadOnlyCollection<ListField> GetFields()
        {
            return Fields;
        }

        /// <summary>A file of the library by its URL relative to the web; it need not exist yet.</summary>
        public RemoteFile GetFile(string relativeUrl)
        {
            return new RemoteFile(this, WebServerRelativeUrl + "/" + relativeUrl.Trim('/'));
        }

        /// <summary>A folder of the library by its URL relative to the web; it need not exist yet.</summary>
        public RemoteFolder GetFolder(string relativeUrl)
        {
            return TargetFolderLocation(relativeUrl);
        }

        public bool CanMaintainMinorVersions()
        {
            return _list.EnableMinorVersions;
        }

        /// <summary>Whether files are kept checked out until they are checked in (the library forces check-out).</summary>
        public bool CanMaintainFileCheckOutVersion()
        {
            return _list.ForceCheckout;
        }

        /// <summary>The library's content types, read once.</summary>
        private SP.ContentTypeCollection ContentTypes
        {
            get
            {
                if (!_contentTypesLoaded)
                {
                    _list.Context.Load(_list.ContentTypes);
                    _list.Context.ExecuteQuery();
                    _contentTypesLoaded = true;
                }
                return _list.ContentTypes;
            }
        }

        private bool _contentTypesLoaded;

        /// <summary>The library's content type with the given name or id, or null.</summary>
        public SP.ContentType GetContentType(string nameOrId)
        {
            foreach (SP.ContentType contentType in ContentTypes)
            {
                if (string.Equals(contentType.Name, nameOrId, StringComparison.OrdinalIgnoreCase)
                    || string.Equals(contentType.StringId, nameOrId, StringComparison.OrdinalIgnoreCase))
                    return contentType;
            }
            return null;
        }

        public int ContentTypeCount => ContentTypes.Count;

        public int GetContentTypeCount()
        {
            return ContentTypeCount;
        }

        /// <summary>The library's default content type (its first), or null.</summary>
        public SP.ContentType DefaultContentType => ContentTypes.Count > 0 ? ContentTypes[0] : null;

        public SP.ContentType GetDefaultContentType()
        {
            return DefaultContentType;
        }

        private const string DocumentSetContentTypeId = "0x0120D520";

        /// <summary>Whether the library holds the Document Set content type (its folders can be document sets).</summary>
        public bool IsOfficeDocumentSetLibrary()
        {
            foreach (SP.ContentType contentType in ContentTypes)
            {
                if (contentType.StringId != null && contentType.StringId.StartsWith(DocumentSetContentTypeId, StringComparison.OrdinalIgnoreCase))
                    return true;
            }
            return false;
        }

        /// <summary>Whether document sets can be created in the library and their versions captured (a Document Set
        /// library on SharePoint 2010 or later).</summary>
        public bool CanCreateDocumentSetLibrary()
        {
            return IsOfficeDocumentSetLibrary() && Web.GetMajorVersionNumber() >= 14;
        }

        /// <summary>The library's client context.</summary>
        internal SP.ClientContext ClientContext => (SP.ClientContext)_list.Context;

        /// <summary>The library's web under the name TaskRunner.FileImportProcess asks for its server version, connection and users by.</summary>
        public TargetWeb Ctx => Web;

        /// <summary>The name under which the task's library activities (columns read, content types read) are recorded.</summary>
        public string TaskLibraryId { get; }

        /// <summary>The library's title.</summary>
        public string Name => _list.Title;

        public Guid Id => _list.Id;

        /// <summary>The library in SharePoint's client library.</summary>
        public SP.List ClientList => _list;

        public Guid GetID()
        {
            return _list.Id;
        }

        /// <summary>
        /// The library's URL as the runner holds it beside its entries' destinations, which are full URLs (TaskRunner.TargetConnectAndMigration
        /// strips it from a destination to find the folders below the library, compares the two, and keeps it as the
        /// previous destination): the full URL of its root folder, without a trailing slash.
        /// </summary>
        public string ServerRelativeUrl => GetUrl();

        /// <summary>The server-relative URL of the library's root folder, without a trailing slash.</summary>
        public string RootFolderServerRelativeUrl => _list.RootFolder.ServerRelativeUrl.TrimEnd('/');

        /// <summary>The library's URL relative to its web (no leading slash).</summary>
        public string SiteRelativeUrl => RootFolderServerRelativeUrl.Substring(_list.ParentWeb.ServerRelativeUrl.TrimEnd('/').Length).TrimStart('/');

        /// <summary>The library's full URL.</summary>
        public string GetUrl()
        {
            return _list.ParentWeb.Url.TrimEnd('/') + "/" + SiteRelativeUrl;
        }

        public int GetItemCount()
        {
            return _list.ItemCount;
        }

        /// <summary>Whether items wait for approval (content approval) before others see them.</summary>
        public bool IsContentApprovalEnabled => _list.EnableModeration;

        /// <summary>Whether files must be checked out before they are changed.</summary>
        public bool IsForceCheckOutEnabled()
        {
            return _list.ForceCheckout;
        }

        /// <summary>The date and time formats and the kind in which the task's date values are read for this library.</summary>
        public string DateFormat { get; private set; } = string.Empty;

        public string TimeFormat { get; private set; } = string.Empty;

        public DateTimeKind DateTimeKind { get; private set; } = DateTimeKind.Unspecified;

        public void SetDateFormat(string dateFormat)
        {
            DateFormat = dateFormat;
        }

        public void SetTimeFormat(string timeFormat)
        {
            TimeFormat = timeFormat;
        }

        public void SetDateTimeKind(DateTimeKind kind)
        {
            DateTimeKind = kind;
        }

        /// <summary>The library's fields, read once.</summary>
        public ReadOnlyCollection<ListField> Fields
        {
            get
            {
                if (_fields == null)
                {
                    var fields = new System.Collections.Generic.List<ListField>();
                    _list.Context.Load(_list.Fields);
                    _list.Context.ExecuteQuery();
                    foreach (SP.Field spField in _list.Fields)
                        fields.Add(new ListField(spField, this));
                    _fields = fields.AsReadOnly();
                }
                return _fields;
            }
        }
    }

    /// <summary>A field of a target library.</summary>
    public partial class ListField
    {
        private readonly SP.Field _field;
        private readonly List _parentList;

        public ListField(SP.Field field, List parentList = null)
        {
            _field = field;
            _parentList = parentList;
        }

        /// <summary>The field's name in the library (its internal name, spaces as _x0020_).</summary>
        public string Name => _field.InternalName;

        public string InternalName => _field.InternalName;

        /// <summary>The field's type name (Text, Choice, TaxonomyFieldType …).</summary>
        public string Type => _field.TypeAsString;

        public string TypeAsString => _field.TypeAsString;

        public bool Required => _field.Required;

        /// <summary>The choices of a Choice or MultiChoice field (empty for other fields).</summary>
        public ICollection<string> Choices => (_field as SP.FieldMultiChoice)?.Choices ?? new string[0];
    }
}
