// The views of the lists the list cache (ListDetailsCache) compares, as its views half (ListDetailsCache.SourceListViews's
// AssociateSourceListViews, .SpecialFields's view lists and GetAssociateDestinationView) and .ListViews (MigrateListViews: CreateListViews,
// UpdateListViews, which reads them as ListDetailsCache.FilePathInformation) name them: 032's SPView under the names that
// half reads (SharePointListView, View), the run's lists' views (SharePointViews, Views) and the destination list making
// the counterpart of a view (GetRelatedListCache().GetDestinationList(view)). Missing from the first commit; each member
// hands on to 032's views (SPViewCollection.GetEquivalentView/Add, SPView.Update/Delete).
using System;
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    partial class ListDetailsCache
    {
        /// <summary>A list view as the run reports it: its URL and its title.</summary>
        internal sealed class FilePathInformation
        {
            internal FilePathInformation(SPView view)
            {
                View = view;
            }

            internal SPView View { get; }

            public string GetSharePointURL() => View.Url;

            public string GetItemName() => View.Title;

            /// <summary>Brings this (destination) view to the source view's definition.</summary>
            public void CopyFrom(FilePathInformation source) => View.Update(source.View);

            // The view's own properties under the names the views half (.SourceListViews, .SpecialFields) reads.
            public string Title => View.Title;
            public Guid Id => View.ID;
            public string DefaultViewUrl => View.Url;
            /// <summary>The kind of the view (HTML, GRID, CALENDAR, ...).</summary>
            public string Form => View.Type;
            public SPViewFieldCollection ViewFields => View.ViewFields;
            public IXPlicaList ParentList => View.ParentList;
            public bool Delete() => View.Delete();
        }

        /// <summary>A list's views as the views half walks them (SharePointViews), and finds one by its id.</summary>
        internal sealed class ViewCollection : List<FilePathInformation>
        {
            internal ViewCollection(SPViewCollection views)
            {
                foreach (SPView view in views)
                {
                    Add(new FilePathInformation(view));
                }
            }

            public FilePathInformation GetByViewId(Guid id) => Find(view => view.Id == id);
        }

        // The view lists the views half fills (.SourceListViews) and hands out (.SpecialFields).
        private readonly List<FilePathInformation> _destinationListCreateViews = new List<FilePathInformation>();
        private readonly List<FilePathInformation> _destinationListOverwriteViews = new List<FilePathInformation>();
        private readonly Dictionary<FilePathInformation, FilePathInformation> _destinationListUpdateViews = new Dictionary<FilePathInformation, FilePathInformation>();
        private readonly List<string> _sourceListUnavailableViews = new List<string>();
    }

    /// <summary>The views of a destination list, which make the counterpart of a source view.</summary>
    internal sealed class RelatedListViews
    {
        private readonly SPList _list;

        internal RelatedListViews(SPList list)
        {
            _list = list;
        }

        /// <summary>The destination view for the source view: the view of its name brought to the source's definition, or
        /// the view created from it; null when neither could be done.</summary>
        public ListDetailsCache.FilePathInformation GetDestinationList(ListDetailsCache.FilePathInformation sourceView)
        {
            if (_list == null || sourceView == null)
            {
                return null;
            }
            SPView destinationView = _list.Views.GetEquivalentView(sourceView.View);
            if (destinationView != null)
            {
                destinationView.Update(sourceView.View);
            }
            else
            {
                destinationView = _list.Views.Add(sourceView.View);
            }
            return destinationView != null ? new ListDetailsCache.FilePathInformation(destinationView) : null;
        }
    }

    internal static class RelatedListViewsMembers
    {
        extension(IXPlicaList list)
        {
            /// <summary>The list's views, read from the list each time.</summary>
            public ListDetailsCache.ViewCollection SharePointViews => new ListDetailsCache.ViewCollection(list.List.Views);
            public SPViewCollection Views => list.List.Views;
            public int ListTemplateID => list.TemplateID;
            public string ParentWebUrl => list.ParentWeb.Url;
        }

        /// <summary>The view of the list whose id is the given one (.SpecialFields pairs a source view with the destination view made
        /// under its id); null where the list has none.</summary>
        public static ListDetailsCache.FilePathInformation GetViewByInternalName(this SPViewCollection views, Guid id) => views.HasView(id) ? new ListDetailsCache.FilePathInformation(views[id]) : null;

        /// <summary>The list's views as the run makes the counterparts of another list's views in it.</summary>
        public static RelatedListViews GetRelatedListCache(this IXPlicaList list) => new RelatedListViews(list != null ? list.List : null);
    }
}
