// The engine's remaining list objects: the date settings of a column (TaskRunnerCore.ItemMetadataValues), SPField (TaskRunner.Core's
// business-data values), SPListDetails (TaskRunner.Sharepoint.Core's system data), SharePointFolder (.FolderSystemDates),
// SharePointList (.RunTask), FolderInfo (.ItemUsersAndContentType), ServerResult (.RequestHandlers). Fields and folders of the destination list over the
// engine's Field and the client library's folder. Missing from the first commit.
using System;
using System.Collections.Generic;
using System.Globalization;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    /// <summary>The date settings of a date column (calendar and culture its values are written in).</summary>
    internal class SPMFieldType
    {
        private readonly Pelvera.SharePoint.Remoting.Field _field;
        internal SPMFieldType(Pelvera.SharePoint.Remoting.Field field) { _field = field; }
        public int GetCalendarType() { return 1; }
        public int GetDatesCulture() { return _field.CultureLCID > 0 ? _field.CultureLCID : CultureInfo.CurrentCulture.LCID; }
    }

    /// <summary>The settings of the destination list that decide which system values are written.</summary>
    public class SPListDetails
    {
        public bool IsContentApprovalEnabled { get; set; }
    }

    /// <summary>A destination folder whose created/modified dates TaskRunnerCore.FolderSystemDates writes.</summary>
    public class SharePointFolder
    {
        private readonly Csom.Folder _folder;
        private readonly Pelvera.Dockit.AllList.Updating.ListManagement.ListItem _item;

        public SharePointFolder(Csom.Folder folder)
        {
            _folder = folder;
            _item = new Pelvera.Dockit.AllList.Updating.ListManagement.ListItem(folder.ListItemAllFields);
        }

        public DateTime GetCreatedDate() { return _folder.TimeCreated; }
        public DateTime GetLastModifiedDate() { return _folder.TimeLastModified; }
        public FolderBaseType GetBaseType() { return new FolderBaseType(_folder.ListItemAllFields.ParentList.BaseType == Csom.BaseType.DocumentLibrary); }
        public SharePointFolderItems GetListItems() { return new SharePointFolderItems(_item); }
        public void SetSpecialFieldValue(string internalName, DateTimeKind kind) { _item.SetDateTimeKind(internalName, kind); }

        /// <summary>Whether the folder is in a document library or a list.</summary>
        public class FolderBaseType
        {
            private readonly bool _library;
            internal FolderBaseType(bool library) { _library = library; }
            public bool IsDocumentLibraryFolder() { return _library; }
        }

        /// <summary>The folder's own item, whose columns are set and then updated.</summary>
        public class SharePointFolderItems
        {
            private readonly Pelvera.Dockit.AllList.Updating.ListManagement.ListItem _item;
            internal SharePointFolderItems(Pelvera.Dockit.AllList.Updating.ListManagement.ListItem item) { _item = item; }
            public void SetSpecificFieldValue(string internalName, object value) { _item.SetValue(internalName, value); }
            internal void SetSpecificFieldValue(Pelvera.SharePoint.Remoting.Field field, object value) { _item.SetValue(field.InternalName, value); }
            public bool Update() { return _item.Update(); }
        }
    }

    /// <summary>The destination list with the lookup settings the run gives it (TaskRunnerCore.RunTask).</summary>
    internal partial class SharePointList : Pelvera.SharePoint.Remoting.List
    {
        public object ButtonSettings { get; private set; }
        public string DateFormat { get; private set; }
        public string TimeFormat { get; private set; }
        public int DefaultTaxonomyFetchCount { get; private set; }

        /// <summary>The task's fill-in setting: always or never add a value (term or choice) that a column lacks, else
        /// as each column allows.</summary>
        public void SetButtonSettings(object settings)
        {
            ButtonSettings = settings;
            foreach (Field field in Fields)
            {
                if (Pelvera.SharePoint.Remoting.FillInFieldAppendType.AlwaysAddNewValues.Equals(settings))
                    field.AllowFillIn = true;
                else if (Pelvera.SharePoint.Remoting.FillInFieldAppendType.DoNotAddNewValues.Equals(settings))
                    field.AllowFillIn = false;
            }
        }
        public void SetDateFormat(string format) { DateFormat = format; }
        public void SetTimeFormat(string format) { TimeFormat = format; }
        public void SetDefaultTaxonomyFetchCount(int count) { DefaultTaxonomyFetchCount = count; }
    }

    /// <summary>A destination folder that the rename action renames (TaskRunnerCore.ItemUsersAndContentType).</summary>
    public class FolderInfo
    {
        private readonly Csom.Folder _folder;

        public FolderInfo(Csom.Folder folder) { _folder = folder; }

        public bool Rename(string newName)
        {
            Csom.ListItem item = _folder.ListItemAllFields;
            item["FileLeafRef"] = newName;
            item.Update();
            item.Context.ExecuteQuery();
            return true;
        }
    }

    /// <summary>An answer of the server that a request handler collects (TaskRunnerCore.RequestHandlers).</summary>
    public class ServerResult
    {
        public string ServerRelativeUrl { get; set; }
        public bool IsFolder { get; set; }
    }
}

namespace Pelvera.Dockit.AllList.Updating.BdcResolveManagement
{
    /// <summary>A business-data column (or one of its secondary columns) whose value TaskRunner.Core resolves.</summary>
    internal class SPField : Pelvera.Dockit.AllList.Updating.ProcessManagement.Field
    {
        public SPField()
        {
            ParentHashColumnCollection = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        }

        public string FieldInternalName { get { return InternalName; } set { InternalName = value; } }
        public string FieldTitle { get { return DisplayName; } set { DisplayName = value; } }
        public string WSPInternalName { get; set; }
        public string ListChannelFieldName { get; set; }
        public string LobEntityName { get; set; }
        public string LobNamespace { get; set; }
        public SPField ParentField { get; set; }
        public List<SPField> FieldCollection { get { return _children; } }
        public Dictionary<string, string> ParentHashColumnCollection { get; private set; }

        private readonly List<SPField> _children = new List<SPField>();

        /// <summary>The connection of the destination list (its server type decides how values are written).</summary>
        public FieldConnection DestinationRequestManager { get; set; }

        /// <summary>The business-data entities whose identifier matches the value (read through the client library).</summary>
        public Microsoft.BusinessData.MetadataModel.Collections.EntityInstanceCollection GetLobPropertySourceValues(string entityName, string value)
        {
            return _entityInstances(entityName, value);
        }

        /// <summary>Finds the entity instances of this column's external content type; set by the list that holds the column.</summary>
        internal Func<string, string, Microsoft.BusinessData.MetadataModel.Collections.EntityInstanceCollection> _entityInstances = (entity, value) => null;

        /// <summary>The value as the RPC interface takes a business-data column: the entity's encoded id.</summary>
        public string GetRpcInternalName(string value)
        {
            return string.IsNullOrEmpty(value) ? string.Empty : value.Trim();
        }
    }

    /// <summary>The connection a business-data column's list is reached through; ServerType is the server's version.</summary>
    internal class FieldConnection
    {
        public FieldConnection(Pelvera.SharePoint.Remoting.SPVersionFamily serverType)
        {
            RequestManager = new ConnectionInfo { ServerType = serverType };
        }

        public ConnectionInfo RequestManager { get; private set; }

        internal class ConnectionInfo
        {
            public Pelvera.SharePoint.Remoting.SPVersionFamily ServerType { get; set; }
        }
    }
}

namespace Pelvera.DMS.AllList
{
    /// <summary>A folder of a destination list with its list and web (TaskRunnerCore.RequestHandlers's request handlers).</summary>
    public interface IDListFolder : IDisposable
    {
        string Url { get; }
        string RelativeUrl { get; }
        DListInfo DList { get; }
        DListWebInfo DListWeb { get; }
    }

    public class DListInfo
    {
        public Guid Guid { get; set; }
        public int ItemCount { get; set; }
    }

    public partial class DListWebInfo
    {
        public string Url { get; set; }
    }

    /// <summary>The CAML query a request handler sends for a folder's items.</summary>
    public class DListQuery
    {
        public DListQuery()
        {
            Query = string.Empty;
        }

        public string Query { get; set; }
        public string ViewFields { get; set; }
        public int RowLimit { get; set; }
    }
}
