// Part of the program's own remote object model as the list exporter (013) calls it: a list's column
// definitions (the remote field under the name 013 uses), the list an export runs on (ExportContext) and the list
// node of an exported list tree.
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;

namespace RemoteSiteModel
{
    /// <summary>A column of a remote list as the exporter's filters read it.</summary>
    public class ColumnDefinition : RemoteListField
    {
        public ColumnDefinition(SPField field) : base(field)
        {
        }

        // The names 013's metadata writers and column info (ListExport/MetadataStructure.cs) read a column by.
        /// <summary>Internal name: the key of the item's values and of the row's column values, and the metadata file's column header.</summary>
        public string GetColumnName() { return Field.InternalName; }
        public string GetName() { return Field.DisplayName; }
        /// <summary>Internal name.</summary>
        public string GetFieldName() { return Field.InternalName; }
        /// <summary>Field type name (Text, Note, Lookup, …).</summary>
        public string GetTypeName() { return Field.Type; }
        public string GetFieldKind() { return Field.Type; }
        public string GetFieldType() { return Field.Type; }
        public bool IsReadOnly() { return Field.ReadOnlyField; }
        public bool IsVisible() { return !Field.Hidden; }
        public string GetSourceType() { return Field.SourceID; }
        /// <summary>The column's schema element, as the list structure file holds it.</summary>
        public System.Xml.XmlNode GetExportNode() { return Field.FieldNode; }

        // The same under the names the engine ListExporter (013) reads a column by.
        public string GetInternalName() { return Field.InternalName; }
        public string GetDisplayName() { return Field.DisplayName; }
        public string GetColumnDisplayName() { return Field.DisplayName; }
        public string GetItemColumnFieldType() { return Field.Type; }
        public System.Xml.XmlNode GetColumnNode() { return Field.FieldNode; }

        /// <summary>True for a column the list hides from its forms.</summary>
        public bool IsColumnHidden() { return Field.Hidden; }
        /// <summary>True for a column of the list's base type (not added by a user).</summary>
        public bool IsFromBaseType() { return Field.FromBaseType; }
    }

    /// <summary>The column definitions of a list.</summary>
    public class ColumnDefinitions : List<ColumnDefinition>
    {
        public ColumnDefinitions()
        {
        }

        /// <summary>The columns as the non-generic collection 013's engine walks them in.</summary>
        public static explicit operator System.Collections.CollectionBase(ColumnDefinitions columns)
        {
            return new ColumnItems(columns);
        }

        private sealed class ColumnItems : System.Collections.CollectionBase
        {
            internal ColumnItems(IEnumerable<ColumnDefinition> columns)
            {
                foreach (ColumnDefinition column in columns) InnerList.Add(column);
            }
        }

        public ColumnDefinitions(SPFieldCollection fields)
        {
            foreach (SPField field in fields)
            {
                Add(new ColumnDefinition(field));
            }
        }

        /// <summary>This list's column with the internal name of the given one; the given column where the list has none.</summary>
        public ColumnDefinition GetMatchingColumn(ColumnDefinition column)
        {
            foreach (ColumnDefinition own in this)
            {
                if (string.Equals(own.GetInternalName(), column.GetInternalName(), System.StringComparison.Ordinal)) return own;
            }
            return column;
        }

        /// <summary>The column with this internal name, else the one with this title; null when none.</summary>
        public ColumnDefinition GetByInternalNameOrTitle(string name)
        {
            foreach (ColumnDefinition column in this)
            {
                if (string.Equals(column.GetInternalName(), name, System.StringComparison.Ordinal)) return column;
            }
            foreach (ColumnDefinition column in this)
            {
                if (string.Equals(column.GetDisplayName(), name, System.StringComparison.OrdinalIgnoreCase)) return column;
            }
            return null;
        }
    }

    /// <summary>The list an export is running on, as 013's metadata column selection reads it.</summary>
    public class ExportContext
    {
        private readonly SPList _list;
        private ColumnDefinitions _columns;

        public ExportContext(SPList list)
        {
            _list = list;
        }

        /// <summary>The 032 list behind this one.</summary>
        public SPList List
        {
            get { return _list; }
        }

        /// <summary>The list's columns, read once from the server.</summary>
        public ColumnDefinitions GetListFields()
        {
            if (_columns == null) _columns = new ColumnDefinitions(_list.Fields);
            return _columns;
        }

        // The list as the engine ListExporter (013) reads it.
        public string GetTitle() { return _list.Title; }
        public string GetUrl() { return _list.AbsoluteUrl; }
        public System.Guid GetId() { return _list.ID; }
        public int GetBaseTemplate() { return _list.ServerTemplate; }
        public SPWeb GetParentWeb() { return _list.ParentWeb; }
        public SPFolder GetRootFolder() { return _list.Root; }
        public SPFieldCollection GetFields() { return _list.Fields; }
        public string GetName() { return _list.Name; }
        public string GetCurrentListUrl() { return _list.AbsoluteUrl; }
        public string GetServerRelativeUrl() { return _list.ServerRelativeUrl; }
        public string GetWebUrl() { return _list.WebFullUrl; }
        public System.Guid GetWebId() { return _list.ParentWeb.ID; }
        public int GetLocaleId() { return _list.ParentWeb.LCID; }
        public string GetCultureName() { return new System.Globalization.CultureInfo(_list.ParentWeb.LCID).Name; }

        /// <summary>The web node the list is in.</summary>
        public ListNode GetWeb() { return new ListNode(_list.ParentWeb); }

        public void Dispose()
        {
        }
    }

    /// <summary>A node (list or folder) of an exported list tree.</summary>
    public class ListNode
    {
        private readonly SPWeb _web;

        public ListNode(SPWeb web)
        {
            _web = web;
        }

        /// <summary>The web of the node.</summary>
        public SPWeb Web
        {
            get { return _web; }
        }

        /// <summary>The request manager of the node's web.</summary>
        public Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager RequestManager
        {
            get { return _web.RequestManager; }
        }

        /// <summary>Resolves a user's name in the form asked for, through the node's web.</summary>
        public string ResolveUserName(string user, Pelvera.SharePoint.Remoting.RequestManagement.UserNameQueryType queryType)
        {
            return _web.QueryUserName(user, queryType);
        }
    }
}
