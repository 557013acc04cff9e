// The program's own remote object model (hashed namespace, declared nowhere in the first commit) as the list
// exporter's view requests and item handlers (IListItemExportHandler) use it: a list view, the query an item request
// is made with, and one collected item of a request (ExportModel). Written from the engine ListExporter's calls, over
// 032's SPView.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using Pelvera.SharePoint.Remoting;

namespace RemoteSiteModel
{
    /// <summary>A view of a list.</summary>
    public class ListViewInfo
    {
        private readonly SPView _view;

        public ListViewInfo(SPView view)
        {
            _view = view;
        }

        /// <summary>The 032 view behind this one.</summary>
        public SPView View
        {
            get { return _view; }
        }

        public string GetTitle() { return _view.Title; }
        public string BYp5WZ() { return _view.Title; }
        public bool IsHidden() { return _view.Hidden; }
        public Guid GetId() { return _view.ID; }
        public Guid GetObjectId() { return _view.ID; }

        public ItemRequestQuery GetQuery() { return GetCamlQuery(); }
        public string GetViewFields() { return GetViewFieldsXml(); }

        /// <summary>The view's query.</summary>
        public ItemRequestQuery GetCamlQuery()
        {
            ItemRequestQuery query = new ItemRequestQuery();
            query.SetQueryText(_view.Query == null ? string.Empty : _view.Query.Query);
            return query;
        }

        /// <summary>The view's fields as a ViewFields fragment.</summary>
        public string GetViewFieldsXml()
        {
            XmlElement node = _view.xml;
            if (node == null) return string.Empty;
            foreach (XmlNode child in node.ChildNodes)
            {
                if (child.LocalName == "ViewFields") return child.InnerXml;
            }
            return string.Empty;
        }
    }

    /// <summary>The CAML query, view fields and query options an item request is made with.</summary>
    public class ItemRequestQuery
    {
        public string QueryText { get; private set; }
        public string ViewFields { get; private set; }
        public string QueryOptions { get; private set; }

        public ItemRequestQuery()
        {
            QueryText = string.Empty;
            ViewFields = string.Empty;
            QueryOptions = string.Empty;
        }

        /// <summary>Sets the CAML query (its Where/OrderBy part).</summary>
        public void SetQueryText(string query) { QueryText = query ?? string.Empty; }
        public void SetQuery(string query) { SetQueryText(query); }
        /// <summary>The CAML query.</summary>
        public string GetCamlQuery() { return QueryText; }
        public string GetText() { return QueryText; }
        /// <summary>Sets the view fields.</summary>
        public void SetViewFieldsXml(string viewFields) { ViewFields = viewFields ?? string.Empty; }
        public void SetViewFields(string viewFields) { SetViewFieldsXml(viewFields); }
        public void SetQueryOptions(string options) { QueryOptions = options ?? string.Empty; }
    }
}

namespace ExportModel
{
    /// <summary>One item a list request collected: its url, list and item ids, values and item node.</summary>
    public class ExportItemResult
    {
        public ExportItemResult(string url, string path, string listId, string itemId, IDictionary fieldValues, XmlElement itemElement, bool isFolder)
        {
            Url = url;
            Path = path;
            ListId = listId;
            ItemId = itemId;
            FieldValues = fieldValues;
            ItemElement = itemElement;
            IsFolder = isFolder;
        }

        public string Url { get; private set; }
        public string Path { get; private set; }
        public string ListId { get; private set; }
        public string ItemId { get; private set; }
        public IDictionary FieldValues { get; private set; }
        public XmlElement ItemElement { get; private set; }
        public bool IsFolder { get; private set; }
        /// <summary>Set when the request was stopped before this item.</summary>
        public bool Cancelled { get; set; }

        public bool IsCancelled() { return Cancelled; }
        public string GetItemPath() { return Path; }
        public string GetResultPath() { return Path; }
        public string yOvfbZ() { return Url; }
        public string GetListId() { return ListId; }
        public string GetResultListId() { return ListId; }
        public string GetItemId() { return ItemId; }
        public string GetResultItemId() { return ItemId; }
        public IDictionary GetFieldValues() { return FieldValues; }
        /// <summary>The item's level in the folder tree.</summary>
        public string GetResultLevel() { return Level.ToString(System.Globalization.CultureInfo.InvariantCulture); }
        public int Level { get; set; }
        public IDictionary GetResultFieldValues() { return FieldValues; }
        public XmlElement GetItemElement() { return ItemElement; }
        public object GetRawData() { return ItemElement; }
        public bool IsFolderResult() { return IsFolder; }
    }

    /// <summary>The first result of a request: it carries the number of items the request will collect.</summary>
    public class ListItemFileResult : ExportItemResult
    {
        private readonly int totalCount;

        public ListItemFileResult(int totalCount)
            : base(string.Empty, string.Empty, string.Empty, string.Empty, null, null, false)
        {
            this.totalCount = totalCount;
        }

        public int GetTotalCount() { return totalCount; }
    }

    /// <summary>The closing result of a request: the request's outcome code.</summary>
    public class __nac89c6f4c3baaaebcfa10cd7 : ExportItemResult
    {
        private readonly int resultCode;

        public __nac89c6f4c3baaaebcfa10cd7(int resultCode)
            : base(string.Empty, string.Empty, string.Empty, string.Empty, null, null, false)
        {
            this.resultCode = resultCode;
        }

        public int __nf39aa3e85a3b7f8f08a00fcd() { return resultCode; }
    }
}
