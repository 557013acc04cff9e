/*
 * Sorts a source list's views into the work the destination list needs, following the task's view
 * export option: views to create, source-to-destination pairs to update, configured entries with
 * no source view, and, when views are not exported, web part and navigation details built from
 * each view page's server-relative URL. AssociateSourceListViews does the sorting. In Overwrite
 * mode it also collects the Ids of destination views whose title matches a source view. After
 * every view is sorted, it deletes each collected view, but only once EnsureViewDeletion confirms
 * that a same-titled source view has all of its columns in the destination list. Failures are
 * written to the error log rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.Windows.Application.Logging;
using static Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.SharePoint.Remoting.DMS;
using Pelvera.SharePoint.Remoting.Console;
using Pelvera.SharePoint.Share;
using Pelvera.SharePoint.ContentObjectModel;
using Pelvera.XPlica.Exporting.Logging;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.Windows.Application.Miscellaneous;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application;
using SPA = Pelvera.SharePoint.Add;
using System.Security;
using Pelvera.XPlica.Exporting.Model.ConfigurationSchemaModel;
using Pelvera.XPlica.Exporting.Services;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    #region ListDetailsCache Class

    internal partial class ListDetailsCache : IDisposable
    {
        /// <summary>
        /// To associate the source list views with destination lists.
        /// </summary>
        private void AssociateSourceListViews()
        {
            // In the selected and excluded modes this is reset for each configured entry. It stays
            // null when the entry led to no source view, and that null is how the entry gets
            // reported unavailable.
            SharePointListView sharePointListView = null;
            SharePointListView destinationView = null; ;
            // Destination view Ids are kept as strings, and the Contains checks keep each Id once,
            // so each view is deleted at most once. The strings are turned back into Guids in the
            // deletion step after the switch.
            List<string> _ExistingViewsToBeDeleted = new List<string>();
            // Declared outside the entry loop so that it spans every configured entry in
            // DoNotExportExcluded. A view that passes the exclusion test is therefore mapped only
            // the first time, though the inner loop runs once per entry.
            HashSet<Guid> excludedCaseMappedViews = new HashSet<Guid>();
            // Anything thrown outside the per-entry try blocks reaches the final catch and ends
            // the method. Views already queued stay queued, and a throw inside the switch means
            // the deletion step never runs.
            try
            {
                ExportSharePointViewsOptions exportSPViewsOpts = this._taskSettings.Metadata.ExportSharePointViews;
                switch (exportSPViewsOpts)
                {
                    #region Export all view
                    case ExportSharePointViewsOptions.ExportAll:
                        foreach (SharePointListView sharePointView in this._sourceList.SharePointViews)
                        {
                            // A null result means no destination view is paired with this source
                            // view, so the view is considered for creation below.
                            destinationView = this.GetAssociateDestinationView(sharePointView);
                            // While mapping, duplicate views are considered. Duplicate views are deleted and the process continues.
                            if (this._taskSettings.Metadata.viewOption == Model.MetadataSettings.ExistingViewSettingsOptions.Overwrite && _destinationList.ListTemplateID != 102 && _destinationList.ListTemplateID != 108)
                            {
                                // In Overwrite mode, unless the destination list template is 102
                                // or 108, every destination view whose title matches ignoring case
                                // is recorded for deletion. destinationView is then cleared, so
                                // the source view is created again instead of updated.
                                IEnumerable<SharePointListView> dupCheckDestinationView = from v in this._destinationList.SharePointViews.Cast<SharePointListView>() where String.Equals(sharePointView.Title, v.Title, StringComparison.InvariantCultureIgnoreCase) select v;
                                if (dupCheckDestinationView != null)
                                {
                                    if (dupCheckDestinationView.Count() > 0)
                                    {
                                        foreach (SharePointListView dup in dupCheckDestinationView)
                                        {
                                            // The existing duplicate view is deleted and created again, so it is remembered for deletion.
                                            if (!_ExistingViewsToBeDeleted.Contains(dup.Id.ToString()))
                                                _ExistingViewsToBeDeleted.Add(dup.Id.ToString());
                                        }
                                        destinationView = null;
                                    }
                                }
                            }

                            // For example, in Overwrite mode on a destination whose template is
                            // neither 102 nor 108, a source view "Open" and a destination view
                            // "OPEN" lead here. "OPEN" is marked for deletion and "Open" is queued
                            // for creation, subject to the title tests below.
                            if (destinationView == null)
                            {
                                // A title equal, ignoring case, to br.afa(), br.afb() or br.afc()
                                // is queued only when the source list template is not 102. Any
                                // other title is queued only when it is not empty.
                                if (sharePointView.Title.Equals(br.afa(), StringComparison.InvariantCultureIgnoreCase) || sharePointView.Title.Equals(br.afb(), StringComparison.InvariantCultureIgnoreCase) || sharePointView.Title.Equals(br.afc(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    if (this._sourceList.ListTemplateID != 102)
                                    {
                                        this._destinationListCreateViews.Add(sharePointView);
                                    }
                                }
                                else if (String.IsNullOrEmpty(sharePointView.Title) == false)
                                {
                                    this._destinationListCreateViews.Add(sharePointView);
                                }
                            }
                            else
                            {
                                int SrcViewCount = 1;
                                int skipOvrWriteViewCount = 1;
                                bool skipOvrWriteView = false;

                                // Counts source views whose title equals the paired destination
                                // view's title. This is a case-sensitive comparison, unlike the
                                // duplicate test above.
                                IEnumerable<SharePointListView> SrcViewCountCheck = from vieww in this._sourceList.SharePointViews.Cast<SharePointListView>() where vieww.Title == destinationView.Title select vieww;
                                if (SrcViewCountCheck != null)
                                {
                                    SrcViewCount = SrcViewCountCheck.Count();
                                }

                                // Counts destination views with that same exact title. Together
                                // with the source count, this decides whether a second same-titled
                                // source view should get its own new view.
                                IEnumerable<SharePointListView> skipOvrWriteViewCount_check = from vieww in this._destinationList.SharePointViews.Cast<SharePointListView>() where vieww.Title == destinationView.Title select vieww;

                                if (skipOvrWriteViewCount_check != null)
                                {
                                    skipOvrWriteViewCount = skipOvrWriteViewCount_check.Count();
                                }

                                // Example: the source has two views titled "Tasks", the
                                // destination has one, and both source views pair with it. The
                                // first is queued for update. When the second arrives, an update
                                // entry keyed on a "Tasks" view already exists and 2 > 1, so the
                                // second is queued for creation and skipOvrWriteView keeps it out
                                // of the update pairs. With one "Tasks" view on each side, 1 > 1
                                // fails and the view is paired normally.
                                foreach (KeyValuePair<SharePointListView, SharePointListView> drct in _destinationListUpdateViews)
                                {

                                    if (drct.Key.Title == destinationView.Title && SrcViewCount > skipOvrWriteViewCount && String.IsNullOrEmpty(sharePointView.Title) == false)
                                    {
                                        this._destinationListCreateViews.Add(sharePointView);
                                        skipOvrWriteView = true;
                                    }
                                }

                                // In Overwrite mode this point is reached only when the
                                // destination template is 102 or 108, or when no destination view
                                // shares the title ignoring case. Without Overwrite, the Id list
                                // stays empty, so no view is deleted and every paired view not
                                // just queued for creation is updated.
                                if (this._taskSettings.Metadata.viewOption == Model.MetadataSettings.ExistingViewSettingsOptions.Overwrite)
                                {
                                    // The special titles, and any view whose destination list has
                                    // template 108, are paired for update only under three
                                    // conditions. The source template must not be 102, the view
                                    // must not have been queued for creation, and the destination
                                    // view's Form must not start with br.afd().
                                    if (sharePointView.Title.Equals(br.afa(), StringComparison.InvariantCultureIgnoreCase) || sharePointView.Title.Equals(br.afb(), StringComparison.InvariantCultureIgnoreCase) || sharePointView.Title.Equals(br.afc(), StringComparison.InvariantCultureIgnoreCase) || destinationView.ParentList.ListTemplateID == 108)
                                    {
                                        if (this._sourceList.ListTemplateID != 102)
                                        {
                                            // Skip the view if the view exists in the destination list
                                            if (skipOvrWriteView == false && destinationView.Form.StartsWith(br.afd()) == false)
                                                this._destinationListUpdateViews.Add(sharePointView, destinationView);
                                        }
                                    }
                                    else
                                    {
                                        // Skip the view if the view exists in the destination list
                                        if (skipOvrWriteView == false)
                                            this._destinationListUpdateViews.Add(sharePointView, destinationView);
                                    }
                                }
                                else
                                {
                                    // Skip views which already exist
                                    if (skipOvrWriteView == false)
                                        this._destinationListUpdateViews.Add(sharePointView, destinationView);
                                }
                            }
                        }
                        break;
                    #endregion
                    #region Export selected view
                    case ExportSharePointViewsOptions.ExportSelected:
                        // Each configured entry is compared with source view titles
                        // case-sensitively. Every view that matches is handled much as in
                        // ExportAll, with the differences noted below.
                        foreach (string strViewID in this._taskSettings.Metadata.Views)
                        {
                            // Empty entries are skipped and are never reported unavailable.
                            if (strViewID != string.Empty)
                            {
                                // The try covers one entry, so a failing entry is logged and the
                                // next entry still runs.
                                try
                                {
                                    // Reset for each entry so that the null check after the inner
                                    // loop reflects this entry alone.
                                    sharePointListView = null;
                                    destinationView = null;
                                    foreach (SharePointListView sharePointView in this._sourceList.SharePointViews)
                                    {
                                        // Several source views can share the entry's title. Each
                                        // of them is mapped, and sharePointListView ends up
                                        // holding the last one, which only matters for the
                                        // unavailable check.
                                        if (string.Equals(sharePointView.Title, strViewID, StringComparison.InvariantCulture))
                                        {
                                            sharePointListView = sharePointView;
                                            destinationView = this.GetAssociateDestinationView(sharePointView);

                                            // While mapping, duplicate views are considered. Duplicate views are deleted and the process continues.
                                            if (this._taskSettings.Metadata.viewOption == Model.MetadataSettings.ExistingViewSettingsOptions.Overwrite && _destinationList.ListTemplateID != 102 && _destinationList.ListTemplateID != 108)
                                            {
                                                IEnumerable<SharePointListView> dupCheckDestinationView = from v in this._destinationList.SharePointViews.Cast<SharePointListView>() where String.Equals(sharePointView.Title, v.Title, StringComparison.InvariantCultureIgnoreCase) select v;
                                                if (dupCheckDestinationView != null)
                                                {
                                                    if (dupCheckDestinationView.Count() > 0)
                                                    {
                                                        foreach (SharePointListView dup in dupCheckDestinationView)
                                                        {
                                                            // The existing duplicate view is deleted and created again, so it is remembered for deletion.
                                                            if (!_ExistingViewsToBeDeleted.Contains(dup.Id.ToString()))
                                                                _ExistingViewsToBeDeleted.Add(dup.Id.ToString());
                                                        }
                                                        destinationView = null;
                                                    }
                                                }
                                            }

                                            if (destinationView == null)
                                            {
                                                // Unlike ExportAll, the special titles here get no
                                                // source template check before creation; a non-empty
                                                // title is the only condition.
                                                if (String.IsNullOrEmpty(sharePointView.Title) == false)
                                                {
                                                    this._destinationListCreateViews.Add(sharePointView);
                                                }
                                            }
                                            else
                                            {
                                                int SrcViewCount = 1;
                                                int skipOvrWriteViewCount = 1;
                                                bool skipOvrWriteView = false;

                                                IEnumerable<SharePointListView> SrcViewCountCheck= from vieww in this._sourceList.SharePointViews.Cast<SharePointListView>() where vieww.Title == destinationView.Title select vieww;
                                                if (SrcViewCountCheck != null)
                                                {
                                                    SrcViewCount = SrcViewCountCheck.Count();
                                                }

                                                IEnumerable<SharePointListView> skipOvrWriteViewCount_check = from vieww in this._destinationList.SharePointViews.Cast<SharePointListView>() where vieww.Title == destinationView.Title select vieww;
                                                
                                                if (skipOvrWriteViewCount_check != null)
                                                {
                                                    skipOvrWriteViewCount = skipOvrWriteViewCount_check.Count();
                                                }

                                                foreach (KeyValuePair<SharePointListView, SharePointListView> drct in _destinationListUpdateViews)
                                                {

                                                    // The same create-instead-of-update rule as
                                                    // ExportAll, but without the non-empty title test.
                                                    if (drct.Key.Title == destinationView.Title && SrcViewCount > skipOvrWriteViewCount)
                                                    {
                                                        this._destinationListCreateViews.Add(sharePointView);
                                                        skipOvrWriteView = true;
                                                    }
                                                }

                                                // On this path the special titles are paired
                                                // whatever the Overwrite setting, and the Form test
                                                // is not applied; only a source template of 102
                                                // keeps them out.
                                                if (sharePointView.Title.Equals(br.afa(), StringComparison.InvariantCultureIgnoreCase) || sharePointView.Title.Equals(br.afc(), StringComparison.InvariantCultureIgnoreCase) || sharePointView.Title.Equals(br.afb(), StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    if (this._sourceList.ListTemplateID != 102)
                                                    {
                                                        // Skip the view if the view exists in the destination list
                                                        if (skipOvrWriteView == false)
                                                            this._destinationListUpdateViews.Add(sharePointView, destinationView);
                                                    }
                                                }
                                                else
                                                {
                                                    // Skip the view if the view exists in the destination list
                                                    if (skipOvrWriteView == false)
                                                        this._destinationListUpdateViews.Add(sharePointView, destinationView);
                                                }
                                            }
                                        }
                                    }
                                    // An entry that matches no source title exactly is recorded
                                    // here. For example, "tasks" is reported when the source only
                                    // has "Tasks".
                                    if (sharePointListView == null)
                                    {
                                        // view does not exists
                                        _sourceListUnavailableViews.Add(strViewID);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // The entry's error is logged with its message, and the loop
                                    // goes on to the next entry.
                                    ActiveErrorLogWriter.WriteToLog(br.aey(), br.afe(), ex.Message);
                                }
                            }
                        }
                        break;
                    #endregion
                    #region To not the Export view
                    case ExportSharePointViewsOptions.DoNotExport:
                        try
                        {
                            // No view is created, updated or deleted in this mode. One try covers
                            // the whole loop, so an exception on any view ends it, and later views
                            // get no web part or navigation entries.
                            foreach (SharePointListView spView in this._sourceList.SharePointViews)
                            {
                                destinationView = this.GetAssociateDestinationView(spView);
                                if (destinationView != null)
                                {
                                    // Each DefaultViewUrl is trimmed of its list's ParentWebUrl
                                    // and prefixed with the parent web's ServerRelativeUrl, giving
                                    // matching server-relative page URLs for source and
                                    // destination.
                                    string sourcePageStrURL = spView.DefaultViewUrl;
                                    string destinationPageStrURL = destinationView.DefaultViewUrl;

                                    // Without this test, Replace would remove every occurrence of
                                    // br.ϊ() from the URL, not only a leading one.
                                    if (String.Equals(this._sourceList.ParentWebUrl, br.ϊ()) == false)
                                    {
                                        sourcePageStrURL = sourcePageStrURL.Replace(this._sourceList.ParentWebUrl, String.Empty);
                                    }
                                    // br.ϊ() is inserted between the web's server-relative URL and
                                    // the rest only when the rest does not already start with it.
                                    sourcePageStrURL = this._sourceList.ParentWeb.ServerRelativeUrl + (sourcePageStrURL.StartsWith(br.ϊ()) ? sourcePageStrURL : br.ϊ() + sourcePageStrURL);

                                    if (String.Equals(this._destinationList.ParentWebUrl, br.ϊ()) == false)
                                    {
                                        destinationPageStrURL = destinationPageStrURL.Replace(this._destinationList.ParentWebUrl, String.Empty);

                                    }
                                    destinationPageStrURL = this._destinationList.ParentWeb.ServerRelativeUrl + (destinationPageStrURL.StartsWith(br.ϊ()) ? destinationPageStrURL : br.ϊ() + destinationPageStrURL);

                                    // A web part entry is recorded only when the task runner has a
                                    // WebPartDetails collection. The navigation update below runs
                                    // either way.
                                    if (this._taskRunnerCore.WebPartDetails != null)
                                    {
                                        try
                                        {
                                            // Each associated view gets its own manager, holding
                                            // both lists and both converted page URLs.
                                            WebPartManager manager = new WebPartManager();
                                            manager.SourceList = this._sourceList;
                                            manager.SourceURl = sourcePageStrURL;
                                            manager.TargetList = this._destinationList;
                                            manager.TargetUrl = destinationPageStrURL;

                                            this._taskRunnerCore.WebPartDetails.Add(manager);
                                        }
                                        catch (Exception ex)
                                        {
                                            // A failure here is logged on its own, and the
                                            // navigation link update for this view still goes
                                            // ahead.
                                            ActiveErrorLogWriter.WriteToLog(br.aey(), br.aff(), ex.Message);
                                        }
                                    }
                                    // Runs once per associated view, with the source and
                                    // destination webs and their page URLs.
                                    this._taskRunnerCore.UpdateNavigationLink(this._sourceList.ParentWeb, this._destinationList.ParentWeb, sourcePageStrURL, destinationPageStrURL);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // Logged once for the whole loop, since the try wraps the loop rather
                            // than each view.
                            ActiveErrorLogWriter.WriteToLog(br.aey(), br.afg(), ex.Message);
                        }
                        break;
                    #endregion
                    #region To not the Export view
                    // Every source view whose title differs from all configured entries is
                    // processed once. A view whose title equals any entry is skipped.
                    case ExportSharePointViewsOptions.DoNotExportExcluded:
                        // The source views are scanned once per non-empty entry. When the
                        // configured list has no non-empty entry, no source view is processed at
                        // all in this mode.
                        foreach (string strViewID in this._taskSettings.Metadata.Views)
                        {
                            if (strViewID != string.Empty)
                            {
                                try
                                {
                                    sharePointListView = null;
                                    destinationView = null;
                                    foreach (SharePointListView sharePointView in this._sourceList.SharePointViews)
                                    {
                                        // This is an inequality test. sharePointListView stays
                                        // null only when the source has no views or all of them
                                        // carry an excluded title, and only then is the entry
                                        // reported unavailable.
                                        if (!this._taskSettings.Metadata.Views.Cast<string>().Any(v => string.Equals(sharePointView.Title, v, StringComparison.InvariantCulture)))
                                        {
                                            sharePointListView = sharePointView;
                                            // The Id set is checked only after sharePointListView
                                            // is set. A view already handled under an earlier
                                            // entry therefore still counts as found for the
                                            // current entry. Example: entries "A" and "B" with
                                            // source views "A", "C" and "D". Under "A", views "C"
                                            // and "D" are mapped. Under "B" they are found again
                                            // but skipped by the set, and "A" is never mapped.
                                            if (!excludedCaseMappedViews.Add(sharePointView.Id))
                                                continue;
                                            destinationView = this.GetAssociateDestinationView(sharePointView);

                                            // While mapping, duplicate views are considered. Duplicate views are deleted and the process continues.
                                            if (this._taskSettings.Metadata.viewOption == Model.MetadataSettings.ExistingViewSettingsOptions.Overwrite && _destinationList.ListTemplateID != 102 && _destinationList.ListTemplateID != 108)
                                            {
                                                IEnumerable<SharePointListView> dupCheckDestinationView = from v in this._destinationList.SharePointViews.Cast<SharePointListView>() where String.Equals(sharePointView.Title, v.Title, StringComparison.InvariantCultureIgnoreCase) select v;
                                                if (dupCheckDestinationView != null)
                                                {
                                                    if (dupCheckDestinationView.Count() > 0)
                                                    {
                                                        foreach (SharePointListView dup in dupCheckDestinationView)
                                                        {
                                                            // The existing duplicate view is deleted and created again, so it is remembered for deletion.
                                                            if (!_ExistingViewsToBeDeleted.Contains(dup.Id.ToString()))
                                                                _ExistingViewsToBeDeleted.Add(dup.Id.ToString());
                                                        }
                                                        destinationView = null;
                                                    }
                                                }
                                            }

                                            if (destinationView == null)
                                            {
                                                // As in ExportSelected, only a non-empty title is
                                                // needed for creation.
                                                if (String.IsNullOrEmpty(sharePointView.Title) == false)
                                                {
                                                    this._destinationListCreateViews.Add(sharePointView);
                                                }
                                            }
                                            else
                                            {
                                                int SrcViewCount = 1;
                                                int skipOvrWriteViewCount = 1;
                                                bool skipOvrWriteView = false;

                                                IEnumerable<SharePointListView> SrcViewCountCheck= from vieww in this._sourceList.SharePointViews.Cast<SharePointListView>() where vieww.Title == destinationView.Title select vieww;
                                                if (SrcViewCountCheck != null)
                                                {
                                                    SrcViewCount = SrcViewCountCheck.Count();
                                                }

                                                IEnumerable<SharePointListView> skipOvrWriteViewCount_check = from vieww in this._destinationList.SharePointViews.Cast<SharePointListView>() where vieww.Title == destinationView.Title select vieww;
                                                
                                                if (skipOvrWriteViewCount_check != null)
                                                {
                                                    skipOvrWriteViewCount = skipOvrWriteViewCount_check.Count();
                                                }

                                                foreach (KeyValuePair<SharePointListView, SharePointListView> drct in _destinationListUpdateViews)
                                                {

                                                    // The same rule as the other modes: a second
                                                    // same-titled source view becomes a new view when
                                                    // the source has more views of that title than the
                                                    // destination.
                                                    if (drct.Key.Title == destinationView.Title && SrcViewCount > skipOvrWriteViewCount)
                                                    {
                                                        this._destinationListCreateViews.Add(sharePointView);
                                                        skipOvrWriteView = true;
                                                    }
                                                }


                                                // Special titles are paired unless the source
                                                // template is 102, with no Overwrite or Form
                                                // condition.
                                                if (sharePointView.Title.Equals(br.afa(), StringComparison.InvariantCultureIgnoreCase) || sharePointView.Title.Equals(br.afc(), StringComparison.InvariantCultureIgnoreCase) || sharePointView.Title.Equals(br.afb(), StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    if (this._sourceList.ListTemplateID != 102)
                                                    {
                                                        // Skip the view if the view exists in the destination list
                                                        if (skipOvrWriteView == false)
                                                            this._destinationListUpdateViews.Add(sharePointView, destinationView);
                                                    }
                                                }
                                                else
                                                {
                                                    // Skip the view if the view exists in the destination list
                                                    if (skipOvrWriteView == false)
                                                        this._destinationListUpdateViews.Add(sharePointView, destinationView);
                                                }
                                            }
                                        }
                                    }
                                    if (sharePointListView == null)
                                    {
                                        // view does not exists
                                        _sourceListUnavailableViews.Add(strViewID);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // The entry's error is logged, and the remaining entries are
                                    // still processed.
                                    ActiveErrorLogWriter.WriteToLog(br.aey(), br.afe(), ex.Message);
                                }
                            }
                        }
                        break;
                    #endregion
                }
                // Delete duplicate views
                if (this._taskSettings.Metadata.viewOption == Model.MetadataSettings.ExistingViewSettingsOptions.Overwrite && _ExistingViewsToBeDeleted != null)
                {
                    // Runs after the switch, so duplicates collected in any mode are deleted only
                    // once every view has been sorted into the create and update collections.
                    foreach (string dupID in _ExistingViewsToBeDeleted)
                    {
                        // A recorded view is deleted only when some source view with the same
                        // title, ignoring case, passes EnsureViewDeletion. Each source view that
                        // fails writes a log entry, and the next same-titled source view is tried.
                        SharePointListView viewToBeDelete = _destinationList.SharePointViews.GetByViewId(new Guid(dupID));

                        foreach (SharePointListView sView in _sourceList.SharePointViews)
                        {
                            if (string.Equals(sView.Title, viewToBeDelete.Title, StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (EnsureViewDeletion(sView, viewToBeDelete))
                                {
                                    // The view is looked up again by Id before Delete. The break
                                    // stops the scan after the first successful deletion, so the
                                    // view is not deleted twice.
                                    _destinationList.SharePointViews.GetByViewId(new Guid(dupID)).Delete();
                                    break;
                                }
                                else
                                {
                                    ActiveErrorLogWriter.WriteToLog(br.aey(), br.afh(), br.afi());
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches failures from the sorting and the deletion steps alike, and logs only
                // the exception message.
                ActiveErrorLogWriter.WriteToLog(br.aey(), br.afe(), ex.Message);
            }
        }
        /// <summary>
        /// Returns true only when every field of sourceView can be found in the destination list,
        /// first by internal name (directly or through an internal-name mapping rule), then by
        /// title. Each source field adds at most one to the counter. Example: three view fields,
        /// two found by name and one by title, gives 3 == 3, so true; with one not found, 2 != 3
        /// gives false and the view is kept. A view with no fields returns true because 0 equals 0.
        /// </summary>
        private bool EnsureViewDeletion(SharePointListView sourceView, SharePointListView destinationView)
        {
            bool rt = false;
            int columnCounter = 0;
            foreach (SPField field in sourceView.ViewFields)
            {
                bool isColumnExists = true;
                // Destination fields are scanned in order. The first name match counts the source
                // field once and ends the scan.
                foreach (SPField destinationField in this._destinationList.Fields)
                {
                    // This starts as the destination field's own name. It is replaced by the source
                    // field's name only when internal-name mapping applies and a mapping rule
                    // for this source field targets this destination field.
                    string sourceField = destinationField.Name;
                    // Mapping rules are used only when mapping settings are loaded and a template
                    // name is set. Only rules of the br.ki() type are read, and with
                    // UseInternalNameForMapping off this pass matches plain names only.
                    if (this._columnMappingSettings != null && this._taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        IEnumerable<MappingColumns> colQuery = null;
                        if (this._taskSettings.Lookup.UseInternalNameForMapping)
                        {
                            colQuery = from targetColumn in this._columnMappingSettings.ColumnMapping.columns
                                       where targetColumn.type == br.ki() && string.Equals(targetColumn.Source, field.Name, StringComparison.InvariantCultureIgnoreCase)
                                       select targetColumn;
                            // Example: source field "Cost" and a rule from "cost" to "Price". When
                            // destination field "Price" is reached, both case-insensitive tests
                            // pass, sourceField becomes "Cost", and the name comparison below
                            // succeeds.
                            if (colQuery != null && colQuery.Count() > 0)
                            {
                                foreach (MappingColumns targetColumn in colQuery)
                                {
                                    if (String.Compare(destinationField.Name, targetColumn.Destination, StringComparison.InvariantCultureIgnoreCase) == 0)
                                    {
                                        sourceField = field.Name;
                                    }
                                }
                            }
                        }
                    }
                    // This comparison is case-sensitive, so a destination field "cost" does not
                    // match source field "Cost" unless a mapping rule links them.
                    if (string.Equals(field.Name, sourceField))
                    {
                        columnCounter += 1;
                        // Clearing the flag marks the field as counted, so the title lookup below
                        // is skipped for it.
                        isColumnExists = false;
                        break;
                    }

                }
                // When no name matched, the field's display name and any mapped destination names
                // are each looked up by title. The first one found adds to the counter.
                if (isColumnExists)
                {
                    // The candidate titles start with the field's display name. Destination names
                    // from display-name mapping rules are added after it, without duplicates.
                    List<String> sourceColumn = new List<String>();
                    sourceColumn.Add(field.DisplayName);
                    if (this._columnMappingSettings != null && this._taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        IEnumerable<MappingColumns> colQuery = null;
                        // Title-based rules apply only when mapping is not by internal name, the
                        // opposite of the condition used in the name pass.
                        if (!this._taskSettings.Lookup.UseInternalNameForMapping)
                        {
                            colQuery = from targetColumn in this._columnMappingSettings.ColumnMapping.columns
                                       where targetColumn.type == br.ki() && string.Equals(targetColumn.Source, field.DisplayName, StringComparison.InvariantCultureIgnoreCase)
                                       select targetColumn;
                            if (colQuery != null && colQuery.Count() > 0)
                            {
                                foreach (MappingColumns targetColumn in colQuery)
                                {
                                    if (!sourceColumn.Contains(targetColumn.Destination))
                                    {
                                        sourceColumn.Add(targetColumn.Destination);
                                    }
                                }
                            }
                        }
                    }
                    foreach (String columnName in sourceColumn)
                    {
                        // The first candidate whose title exists in the destination list counts
                        // the field once; later candidates are not checked.
                        if (this._destinationList.Fields.GetByTitle(columnName) != null)
                        {
                            columnCounter += 1;
                            break;
                        }
                    }
                }
            }
            // The counter reaches ViewFields.Count only if every source field was found, since
            // each field adds at most one.
            if (columnCounter == sourceView.ViewFields.Count)
            {
                rt = true;
            }
            return rt;
        }

    }
    #endregion
}
