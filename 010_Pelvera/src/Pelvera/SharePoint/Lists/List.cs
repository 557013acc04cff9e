// The destination library of an import task as the runner names it (TaskRunner.12: Pelvera.SharePoint.Lists.List; its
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

        /// <summary>The name under which the task's library activities (columns read, content types read) are recorded.</summary>
        public string TaskLibraryId { get; }

        /// <summary>The library's title.</summary>
        public string Name => _list.Title;

        public Guid GetID()
        {
            return _list.Id;
        }

        /// <summary>The library's server-relative URL (of its root folder, without a trailing slash).</summary>
        public string ServerRelativeUrl => _list.RootFolder.ServerRelativeUrl.TrimEnd('/');

        /// <summary>The library's URL relative to its web (no leading slash).</summary>
        public string SiteRelativeUrl => ServerRelativeUrl.Substring(_list.ParentWeb.ServerRelativeUrl.TrimEnd('/').Length).TrimStart('/');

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
                        fields.Add(new ListField(spField));
                    _fields = fields.AsReadOnly();
                }
                return _fields;
            }
        }
    }

    /// <summary>A field of a target library.</summary>
    public class ListField
    {
        private readonly SP.Field _field;

        public ListField(SP.Field field)
        {
            _field = field;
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
