// The views half of the main version's list cache (ListDetailsCache, .4), which no file of the first commit holds for the
// one model (missing from the first commit): .25 (MigrateListViews: CreateListViews, BeginUpdateListViews, UpdateListViews)
// reads the source list's views sorted into the views to create, to overwrite and to update, as
// ListDetailsCache.FilePathInformation, and has the destination list make (or find) the counterpart of a view through
// GetRelatedListCache().GetDestinationList(view). Carried over from the views half of another version's cache
// (ListDetailsCache.6 AssociateSourceListViews, ListDetailsCache.7's view lists, both out of the build) onto 032's views
// (SPViewCollection.GetEquivalentView/Add, SPView.Update).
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
        }

        private bool _viewsAssociated;
        private readonly List<FilePathInformation> _destinationListCreateViews = new List<FilePathInformation>();
        private readonly List<FilePathInformation> _destinationListOverwriteViews = new List<FilePathInformation>();
        private readonly Dictionary<FilePathInformation, FilePathInformation> _destinationListUpdateViews = new Dictionary<FilePathInformation, FilePathInformation>();

        /// <summary>The source views the destination list lacks (or, when existing views are overwritten, has).</summary>
        public List<FilePathInformation> DestinationListCreateViews
        {
            get { AssociateSourceListViews(); return _destinationListCreateViews; }
        }

        /// <summary>The views to create that replace a view of the same name on the destination list.</summary>
        public List<FilePathInformation> DestinationListOverwriteViews
        {
            get { AssociateSourceListViews(); return _destinationListOverwriteViews; }
        }

        /// <summary>The source views the destination list already has, with their destination counterparts.</summary>
        public Dictionary<FilePathInformation, FilePathInformation> DestinationListUpdateViews
        {
            get { AssociateSourceListViews(); return _destinationListUpdateViews; }
        }

        /// <summary>Sorts the source list's views (all, the selected or all but the excluded ones, as the task says) into
        /// those to create and those the destination already has. With existing views overwritten, a view the destination
        /// has is created again over it instead of being left.</summary>
        private void AssociateSourceListViews()
        {
            if (_viewsAssociated)
            {
                return;
            }
            _viewsAssociated = true;
            if (_sourceList == null || _destinationList == null || _taskSettings == null)
            {
                return;
            }
            try
            {
                Model.MetadataSettings metadata = _taskSettings.Metadata;
                SPViewCollection destinationViews = _destinationList.List.Views;
                foreach (SPView sourceView in _sourceList.List.Views)
                {
                    if (string.IsNullOrEmpty(sourceView.Title) || !IsViewExported(metadata, sourceView.Title))
                    {
                        continue;
                    }
                    SPView destinationView = destinationViews.GetEquivalentView(sourceView);
                    FilePathInformation source = new FilePathInformation(sourceView);
                    if (destinationView == null)
                    {
                        _destinationListCreateViews.Add(source);
                    }
                    else if (metadata.viewOption == Model.MetadataSettings.ExistingViewSettingsOptions.Overwrite)
                    {
                        _destinationListCreateViews.Add(source);
                        _destinationListOverwriteViews.Add(source);
                    }
                    else
                    {
                        _destinationListUpdateViews.Add(source, new FilePathInformation(destinationView));
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ListDetailsCache", "AssociateSourceListViews", ex.Message);
            }
        }

        private static bool IsViewExported(Model.MetadataSettings metadata, string title)
        {
            switch (metadata.ExportSharePointViews)
            {
                case ExportSharePointViewsOptions.ExportAll:
                    return true;
                case ExportSharePointViewsOptions.ExportSelected:
                    return metadata.Views.Contains(title);
                case ExportSharePointViewsOptions.DoNotExportExcluded:
                    return !metadata.Views.Contains(title);
                default:
                    return false;
            }
        }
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
        /// <summary>The list's views as the run makes the counterparts of another list's views in it.</summary>
        public static RelatedListViews GetRelatedListCache(this IXPlicaList list) => new RelatedListViews(list != null ? list.List : null);
    }
}
