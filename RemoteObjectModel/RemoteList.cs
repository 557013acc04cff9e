// The program's own remote object model (hashed namespace, declared nowhere in the first commit):
// written from its callers (023's ListExecutionContext, 018's ListDetailsCache) on top of 032's
// SharePoint object model. A remote list hands out its fields; a remote field exposes its names,
// type, choices and lookup relation.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using Pelvera.SharePoint.Remoting;

namespace RemoteSiteModel
{
    /// <summary>A SharePoint list as the engines see it.</summary>
    public partial class SiteList : IDisposable
    {
        private SPList _list;
        private RemoteFieldCollection _fields;

        public SiteList(SPList list)
        {
            _list = list;
        }

        /// <summary>The 032 list behind this one.</summary>
        public SPList List
        {
            get { return _list; }
        }

        // The 032 list's own properties, under the names 018's TaskRunnerCore reads them (it holds this class as IXPlicaList).
        public SPWeb ParentWeb => _list.ParentWeb;
        public string Title => _list.Title;
        public int Version => _list.Version;
        public int Locale => _list.Locale;
        public int BaseType => _list.BaseType;
        public bool EnableVersioning => _list.EnableVersioning;
        public bool EnableModeration => _list.EnableModeration;
        public Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager RequestManager => _list.RequestManager;
        public bool EnableMinorVersions => _list.EnableMinorVersion;
        public int BaseTemplate => _list.ServerTemplate;
        public string GetTitle() => _list.Title;
        public string GetListTitle() => _list.Title;
        public Guid GetId() => _list.ID;
        public Guid GetListGuid() => _list.ID;
        public Guid GetListID() => _list.ID;
        public int GetBaseTemplate() => _list.ServerTemplate;
        public int GetBaseType() => _list.BaseType;
        public int GetItemCount() => _list.ItemCount;
        public string GetDefaultViewUrl() => _list.DefaultViewUrl;
        public SPWeb GetWeb() => _list.ParentWeb;
        public SPWeb GetParentWeb() => _list.ParentWeb;
        public Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager GetRequestManager() => _list.RequestManager;
        public string GetLocation() => _list.AbsoluteUrl;
        public string GetUrl() => _list.AbsoluteUrl;
        public string URL => _list.AbsoluteUrl;
        public string RootFolderUrl() => _list.ServerRelativeUrl;
        public string GetListName() => _list.Title;
        public bool HasApprovalFeature() => _list.EnableModeration;
        public bool IsContentApprovalEnabled() => _list.EnableModeration;
        public bool HasFileVersioningFeature() => _list.EnableVersioning;
        public bool IsVersioningEnabled() => _list.EnableVersioning;
        public int GetTemplateType() => _list.ServerTemplate;
        public int TemplateID => _list.ServerTemplate;
        public bool IsDocumentLibrary() => _list.BaseType == 1;
        public int ItemCount => _list.ItemCount;
        public bool HasUniqueRoleAssignments() => _list.HasUniqueRoleAssignment();
        public string GetName() => _list.Title;
        public string Url => _list.AbsoluteUrl;
        public string ListUrl() => _list.AbsoluteUrl;
        public string FullUrl() => _list.AbsoluteUrl;
        public string Path => _list.AbsoluteUrl;
        public string DisplayName => _list.Title;
        public string SPListName => _list.Title;
        public int SPTemplateID => _list.ServerTemplate;
        public int ListTemplateLocale => _list.Locale;
        public SPWeb Web => _list.ParentWeb;
        public string WebUrl => _list.ParentWeb.Url;
        // The site collection the list belongs to, as its root web.
        public SPWeb GetSite() => _list.ParentWeb.TopRoot;
        // More of the 032 list's own properties under the names 018's TaskRunnerCore partials read them.
        public SPFieldCollection Fields => _list.Fields;
        public Guid Id => _list.ID;
        public Guid ListGuid => _list.ID;
        public string Name => _list.Name;
        public string ListName => _list.Title;
        public string ListTitle() => _list.Title;
        public string AbsoluteUrl => _list.AbsoluteUrl;
        public string GetServerRelativeUrl() => _list.ServerRelativeUrl;
        // The list's server-relative path without its leading slash (the callers put one before it).
        public string ListPath => (_list.ServerRelativeUrl ?? string.Empty).TrimStart('/');

        /// <summary>The list's fields, read once from the server.</summary>
        public RemoteFieldCollection GetListFields()
        {
            if (_fields == null && _list != null && _list.Fields != null)
            {
                _fields = new RemoteFieldCollection(_list.Fields);
            }
            return _fields;
        }

        public void Dispose()
        {
            _fields = null;
            if (_list != null)
            {
                _list.Dispose();
                _list = null;
            }
        }
    }

    /// <summary>The fields of a remote list.</summary>
    public class RemoteFieldCollection : IEnumerable<RemoteListField>
    {
        private readonly List<RemoteListField> _fields = new List<RemoteListField>();

        public RemoteFieldCollection(SPFieldCollection fields)
        {
            foreach (SPField field in fields)
            {
                _fields.Add(new RemoteListField(field));
            }
        }

        public int Count
        {
            get { return _fields.Count; }
        }

        /// <summary>The field with this internal name, else the one with this title; null when none.</summary>
        public RemoteListField GetByInternalNameOrTitle(string name)
        {
            foreach (RemoteListField field in _fields)
            {
                if (string.Equals(field.GetInternalName(), name, StringComparison.Ordinal))
                {
                    return field;
                }
            }
            foreach (RemoteListField field in _fields)
            {
                if (string.Equals(field.GetDisplayName(), name, StringComparison.OrdinalIgnoreCase))
                {
                    return field;
                }
            }
            return null;
        }

        public IEnumerator<RemoteListField> GetEnumerator()
        {
            return _fields.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>A field (column) of a remote list.</summary>
    public partial class RemoteListField
    {
        private readonly SPField _field;

        public RemoteListField(SPField field)
        {
            _field = field;
        }

        /// <summary>The 032 field behind this one.</summary>
        public SPField Field
        {
            get { return _field; }
        }

        // The 032 field's names and type under the property names 018's TaskRunnerCore partials read them by.
        public string Type => _field.Type;
        public string InternalName => _field.InternalName;
        public string DisplayName => _field.DisplayName;

        /// <summary>Name used in log entries.</summary>
        public string BYp5WZ()
        {
            return _field.InternalName;
        }

        /// <summary>Field type name (Text, Choice, MultiChoice, Lookup, …).</summary>
        public string GetFieldTypeName()
        {
            return _field.Type;
        }

        /// <summary>The choice values of a choice field.</summary>
        public StringCollection GetChoices()
        {
            return _field.Choices ?? new StringCollection();
        }

        /// <summary>True for a lookup field, whose values depend on another list.</summary>
        public bool IsLookup()
        {
            string type = _field.Type ?? string.Empty;
            return type.Equals("Lookup", StringComparison.OrdinalIgnoreCase) || type.Equals("LookupMulti", StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>For a dependent lookup field: the internal name of the lookup field it belongs to.</summary>
        public string GetFieldRef()
        {
            return _field.FieldRef;
        }
    }
}
