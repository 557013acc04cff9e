// The list exporter's items in the program's own remote object model (hashed namespace, declared nowhere in the
// first commit), written from the engine ListExporter's calls on top of 032's SharePoint object model: a document
// (a library's file), a list item, a folder and a file's version. Only members whose meaning the calls show are here;
// the rest of what the engine calls stays listed in the csproj.
using System;
using System.Collections;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace RemoteSiteModel
{
    /// <summary>A document of a library: a file with its list item.</summary>
    public partial class DocumentRecord : IDisposable
    {
        private readonly SPFile _file;

        public DocumentRecord(SPFile file)
        {
            _file = file;
        }

        /// <summary>The 032 file behind this one.</summary>
        public SPFile File
        {
            get { return _file; }
        }

        public string GetName() { return _file.Name; }
        public string GetFileName() { return _file.Name; }
        public string GetTitle() { return _file.Title; }
        public string GetUrl() { return _file.Url; }
        public string GetAbsoluteUrl() { return _file.AbsoluteUrl; }
        public string GetAuthor() { return _file.Author; }
        public string GetCreatedBy() { return _file.Author; }
        public string GetEditor() { return _file.ModifiedBy; }
        public string GetModifiedBy() { return _file.ModifiedBy; }
        public DateTime GetCreatedDate() { return _file.TimeCreated; }
        public DateTime GetModifiedDate() { return _file.TimeModified; }
        public DateTime GetCreatedLocal() { return _file.TimeCreated.ToLocalTime(); }
        public DateTime GetModifiedLocal() { return _file.TimeModified.ToLocalTime(); }
        public double GetSize() { return _file.Size; }
        public XmlElement GetXmlElement() { return _file.FileXMLNode; }
        public Hashtable GetProperties() { return _file.Properties; }
        public Hashtable GetItemProperties() { return _file.ListItemProperties; }
        public Hashtable GetFieldValues() { return _file.ListItemProperties; }

        /// <summary>The list the document is in.</summary>
        public ExportContext GetParentList() { return new ExportContext(_file.ContainingList); }
        public ExportContext GetContext() { return GetParentList(); }

        /// <summary>The document's list item id.</summary>
        public string GetItemId() { return _file.ID.ToString(); }
        public string GetIdentifier() { return _file.ID.ToString(); }
        public string GetServerUrl() { return _file.Url; }
        public string GetOriginalUrl() { return _file.Url; }
        public System.Version GetVersion() { return _file.Version; }
        public System.Version GetVersionLabel() { return _file.Version; }
        public bool HasStreamContent() { return _file.Exists; }

        /// <summary>The folder the document is in.</summary>
        public ExportItemInfo GetFolder() { return new ExportItemInfo(_file.ParentFolder); }


        public void ResetStatus() { _file.ResetStatus(); }
        public void Dispose() { _file.Dispose(); }
    }

    /// <summary>An item of a list.</summary>
    public partial class ExportItem : IDisposable
    {
        private readonly SPListItem _item;

        public ExportItem(SPListItem item)
        {
            _item = item;
        }

        /// <summary>The 032 list item behind this one.</summary>
        public SPListItem Item
        {
            get { return _item; }
        }

        public string GetTitle() { return _item.Title; }
        public string GetUrl() { return _item.Url; }
        public string GetAbsoluteUrl() { return _item.AbsoluteUrl; }
        public string GetIdentifier() { return _item.ID.ToString(); }
        public string GetCreatedBy() { return _item.Author; }
        public string GetModifiedBy() { return _item.ModifiedBy; }
        public DateTime GetCreated() { return _item.TimeCreated; }
        public DateTime GetModified() { return _item.TimeModified; }
        public DateTime GetCreatedDate() { return _item.TimeCreated; }
        public DateTime GetModifiedDate() { return _item.TimeModified; }
        public XmlElement GetXmlElement() { return _item.ItemXMLNode; }
        public Hashtable GetProperties() { return _item.Properties; }
        public Hashtable GetItemProperties() { return _item.ListItemProperties; }
        public Hashtable GetFieldValues() { return _item.ListItemProperties; }
        public bool HasAttachments() { return _item.HasAttachments; }
        public RemoteObjectType GetObjectType() { return _item.ObjectType; }

        /// <summary>The list the item is in.</summary>
        public ExportContext GetParentList() { return new ExportContext(_item.ContainingList); }
        public ExportContext GetContext() { return GetParentList(); }
        public System.Version GetVersion() { return _item.Version; }
        public System.Version GetVersionNumber() { return _item.Version; }

        /// <summary>A list item has no file content.</summary>
        public bool HasStreamContent() { return false; }

        /// <summary>The folder the item is in.</summary>
        public ExportItemInfo GetFolder() { return new ExportItemInfo(_item.ParentFolder); }
        public ExportItemInfo GetParentFolder() { return GetFolder(); }

        public void ResetStatus() { _item.ResetStatus(); }
        public void Dispose() { _item.Dispose(); }
    }

    /// <summary>A folder of a list.</summary>
    public partial class ExportItemInfo : IDisposable
    {
        private readonly SPFolder _folder;

        public ExportItemInfo(SPFolder folder)
        {
            _folder = folder;
        }

        /// <summary>The 032 folder behind this one.</summary>
        public SPFolder Folder
        {
            get { return _folder; }
        }

        /// <summary>The folder's url relative to its web.</summary>
        public string RelativeUrl
        {
            get { return _folder.FolderUrl; }
        }

        public string GetName() { return _folder.Name; }
        public string GetTitle() { return _folder.Title; }
        public string GetServerRelativeUrl() { return _folder.FolderUrl; }
        public DateTime GetCreated() { return _folder.TimeCreated; }
        public DateTime GetModified() { return _folder.TimeModified; }
        public Hashtable GetFieldValues() { return _folder.ListItemProperties; }
        public string GetUrl() { return _folder.FolderUrl; }
        public string GetAbsoluteUrl() { return _folder.AbsoluteUrl; }
        public string GetCreatedBy() { return _folder.Author; }
        public string GetModifiedBy() { return _folder.ModifiedBy; }
        public DateTime GetCreatedDate() { return _folder.TimeCreated; }
        public DateTime GetModifiedDate() { return _folder.TimeModified; }
        public XmlElement GetXmlElement() { return _folder.FolderXMLNode; }
        public Hashtable GetProperties() { return _folder.Properties; }
        public bool IsAvailable() { return _folder.Exists; }

        /// <summary>The name of the folder the folder is in; empty for a list's root folder.</summary>
        public string GetParentName()
        {
            return _folder.ParentFolder == null ? string.Empty : _folder.ParentFolder.Name;
        }

        /// <summary>The url of the folder the folder is in; empty for a list's root folder.</summary>
        public string GetParentPath()
        {
            return _folder.ParentFolder == null ? string.Empty : _folder.ParentFolder.FolderUrl;
        }

        /// <summary>The list the folder is in.</summary>
        public ExportContext GetContext() { return new ExportContext(_folder.ContainingList); }

        public void ResetStatus() { }
        public void Dispose() { }
    }

    /// <summary>A version of a library's file.</summary>
    public partial class ExportFileVersion
    {
        private readonly SPFileVersion _version;

        public ExportFileVersion(SPFileVersion version)
        {
            _version = version;
        }

        /// <summary>The 032 file version behind this one.</summary>
        public SPFileVersion Version
        {
            get { return _version; }
        }

        public double GetSize() { return _version.Size; }
        public double GetVersionSize() { return _version.Size; }
        public string GetVersionId() { return _version.ID.ToString(); }
        public DateTime GetVersionModifiedLocal() { return _version.Created.ToLocalTime(); }
        public Hashtable GetFieldValues() { return _version.Properties; }
        public System.Version GetVersion() { return _version.ID; }
        public System.Version GetVersionNumber() { return _version.ID; }
        public DateTime GetVersionDate() { return _version.Created; }
        public string GetLeafName() { return System.IO.Path.GetFileName(_version.Url); }

        /// <summary>The document the version belongs to.</summary>
        public DocumentRecord GetFile() { return new DocumentRecord(_version.File); }
        public DocumentRecord GetItem() { return GetFile(); }
        public DocumentRecord GetListItem() { return GetFile(); }

    }
}
