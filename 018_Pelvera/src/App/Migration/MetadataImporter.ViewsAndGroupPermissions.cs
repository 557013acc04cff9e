/*
 * Finishes per-item report rows, copies list views from a source list to a target list, reports or
 * overwrites views that already exist in the target, tests whether a view's columns all exist in
 * the target, and migrates list permissions and group owners. The view methods pass their results
 * through shared instance fields rather than return values. Each view loop sets fromPath, toPath,
 * fromTitle, sourceListName, reportNumber, itemLink and errors, then calls UpdateReportItemLevel
 * once for that view. PrepareViewExport fixes the order: reset the view counters, copy the source
 * views, handle views already in the target, then copy the quick launch setting when overwriting.
 * Both group-owner routines bracket their work with GetDelimiters and ReleaseDelimiters on
 * ConnectionSettings, passing the same callback each time.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Pelvera.XPlica;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.Model;
using Microsoft.SharePoint.Client;
using Logging;
using SharePointObjects;
using Group = Microsoft.SharePoint.Client.Group;
using ClientContext = Microsoft.SharePoint.Client.ClientContext;
namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region private bool ExportItem(FileItem itemSource, string exportError, double processValue)
        /// <summary>
        /// Finishes the report state for one item and tells the caller whether to go on. It returns
        /// false when an item rule failed or ShouldAbortOnWarnings is set, after writing the row
        /// and advancing progress, and returns true otherwise. The steps build up itemLink and
        /// errors in a fixed order, so each step sees the text left by the steps before it.
        /// </summary>
        private bool ExportItem(FileItem itemSource, string exportError, double processValue)
        {
            startTime = DateTime.Now;
            ResetMigrationState();
            // toPath holds the item's full URL as the target path for this row.
            toPath = itemSource.GetFullUrl();

            // When IsExchangeList is true, isDateRuleActive is set and defaultApprovalState takes
            // the string form of the server info. Otherwise this method leaves
            // defaultApprovalState as it is.
            isDateRuleActive = itemSource.IsExchangeList();
            if (isDateRuleActive)
            {
                defaultApprovalState = itemSource.GetServerInfo().ToString();
            }
            // ApplyRowMetadata runs before the checks below, so any change it makes to the rule
            // flags or to itemLink is seen by them.
            ApplyRowMetadata(itemSource, exportError);
            isWebRuleActive = true;
            // With ShouldAbortOnWarnings set and no message yet, the row gets code -10 and the
            // skipped warning. If a message is already present, the message and code are left
            // alone, but the method still returns false below.
            if (ShouldAbortOnWarnings && itemLink == "")
            {
                reportNumber = -10;
                itemLink = Strings.ItemSkippedWarning();
            }
            // When the item was migrated but isListItemActive is false and newListItemsCollection
            // exists, the list title is merged with a label. The label that mentions rules is
            // chosen when either the folder rule or the item rule is active.
            if (migrated && !isListItemActive && newListItemsCollection != null)
            {
                if (isFolderRuleActive || isItemRuleActive)
                {
                    currentListTitle = MergeFieldValue(Strings.MergedWithRulesLabel(), currentListTitle);
                }
                else
                {
                    currentListTitle = MergeFieldValue(Strings.MergedLabel(), currentListTitle);
                }
            }
            // An empty itemLink marks this as the first message, so the row code becomes -10 and
            // no separator goes in front. Otherwise the failure text is appended after a
            // separator. Example: itemLink "A" becomes "A" + separator + item-rule text.
            if (isItemRuleActive)
            {
                if (itemLink == "")
                {
                    reportNumber = -10;
                    itemLink = "";
                }
                else
                {
                    itemLink += Strings.MessageSeparator();
                }
                itemLink += Strings.ItemRuleFailed();
            }
            // Same pattern for the folder rule. When both rules are active, the item-rule text is
            // already there, so the folder-rule text follows it after a separator. The code is set
            // to -10 only by the block that finds itemLink empty.
            if (isFolderRuleActive)
            {
                if (itemLink == "")
                {
                    reportNumber = -10;
                    itemLink = "";
                }
                else
                {
                    itemLink += Strings.MessageSeparator();
                }
                itemLink += Strings.FolderRuleFailed();
            }

            // Either condition ends the item here: the row is updated, processValue is added to
            // processedValue and false is returned.
            if (isItemRuleActive || ShouldAbortOnWarnings)
            {
                if (migrated)
                {
                    // isReferenceRefreshed lets RefreshReferences run only while the flag is still
                    // false. Once it is set here, later calls skip the refresh unless something
                    // else clears the flag.
                    if (!isReferenceRefreshed && isListItemActive)
                    {
                        isReferenceRefreshed = true;
                        RefreshReferences();
                    }
                    // The merged list title is written to the row and also appended to errors
                    // behind its prefix.
                    UpdateRowStatus(matchedRow, currentListTitle);
                    errors = MergeFieldValue(errors, Strings.ListTitlePrefix() + currentListTitle);
                }
                if (isExtraRuleActive)
                {
                    // A separator is added only when errors already has text that does not end
                    // with the terminator. An empty errors therefore gets no leading separator,
                    // and a terminated message does not get a second one. Example: errors "x"
                    // becomes "x" + separator + web prefix + currentWebUrl.
                    if (errors != string.Empty && !errors.EndsWith(Strings.MessageTerminator()))
                    {
                        errors += Strings.MessageSeparator();
                    }
                    errors = errors + Strings.WebUrlPrefix() + currentWebUrl;
                }
                if (approvalDetail != "")
                {
                    errors = MergeFieldValue(errors, Strings.ApprovalDetailPrefix() + approvalDetail);
                }

                // processValue is added only on this early-return path; on the true path this
                // method does not add it.
                processedValue += processValue;
                UpdateReportItemLevel();
                UpdateProgress();
                return false;
            }
            return true;
        }
        #endregion private bool ExportItem(FileItem itemSource, string exportError, double processValue)


        #region private void PrepareViewExport()

        /// <summary>
        /// Resets the four view counters, then copies the source views and handles existing ones in
        /// that order, so the counters cover only this run. With the overwrite option, it also
        /// copies the source list's quick launch setting to the target list.
        /// </summary>
        private void PrepareViewExport()
        {
            mappedItemsCount = 0;
            failedViews = 0;
            ignoredViews = 0;
            migratedViewCount = 0;
            if (ExportConfig.Metadata.ExportSharePointViews != ViewSettingsOption.ViewNotSelected)
            {
                // Errors while building or showing the start message are swallowed, so failing to
                // read the source list title does not stop view migration.
                try
                {
                    error = Strings.ViewExportStarting() + FieldMappingSource.GetListTitle() + Strings.ViewExportStartingSuffix();
                    UpdateProgress();
                }
                catch (Exception)
                {
                }
            }
            // MigrateSourceViews checks the view setting itself, while MapExistingViews is called
            // whatever that setting is.
            MigrateSourceViews();
            MapExistingViews();

            if (ExportConfig.Metadata.viewOption == MetadataSettings.ExistingViewSettingsOptions.Overwrite)
            {
                try
                {
                    // Runs only for targets newer than Version14. The context is switched first. A
                    // client context for the target web then loads the web, gets the target list
                    // by title, copies OnQuickLaunch from the source and saves it in a second
                    // ExecuteQuery.
                    if (SiteSettings.GetSPWeb().GetServerInfo().GetSPVersion() > SPVersionFamily.Version14)
                    {
                        SiteSettings.GetSPWeb().RequestManager.SetContextToSharePoint(true);
                        using (ClientContext clientContext = ClientContextFactory2.GetClientContext(SiteSettings.GetSPWeb().GetUrl()))
                        {
                            Web web = clientContext.Web;
                            clientContext.Load(web);
                            clientContext.ExecuteQuery();
                            List l = web.Lists.GetByTitle(SiteSettings.GetListTitle());
                            clientContext.Load(l);
                            l.OnQuickLaunch = FieldMappingSource.GetOnQuickLaunch();
                            l.Update();
                            clientContext.ExecuteQuery();
                        }
                    }
                }
                catch (Exception ex)
                {
                    // A failure here is logged and not rethrown, so the views already handled keep
                    // the rows they were given.
                    ExportLogger.GetInstance().WriteToLog(Strings.QuickLaunchLogSource(), Strings.QuickLaunchUpdateFailed(), new Object[] { Strings.QuickLaunchLogDetail(), ex.Message });
                }
            }
        }

        /// <summary>
        /// Copies each view in ViewCollection.views to the target list and writes one report row
        /// per view, adding to mappedItemsCount and then to either migratedViewCount or
        /// failedViews. When useCsomApi is set and the target is Version14, ViewUpdater.CopyView
        /// works by URL and its outcome is judged by viewError. Otherwise the target list's
        /// CopyView is used and its outcome is judged by a non-null result.
        /// </summary>
        private void MigrateSourceViews()
        {
            // destinationView is declared outside the loop and is reset at the start of each view,
            // so a view that throws before CopyView sees null in the finally block.
            SPView destinationView = null;
            string viewError = string.Empty;
            bool doConvert = false;

            try
            {
                // Nothing runs and no rows are written when views are not selected, or when
                // ViewCollection is null or has no views.
                if (ExportConfig.Metadata.ExportSharePointViews != ViewSettingsOption.ViewNotSelected && ViewCollection != null && ViewCollection.views.Count > 0)
                {
                    string source, source2;
                    Uri uri;
                    MigrationGroup map;

                    foreach (SPView sourceView in ViewCollection.views)
                    {
                        source = sourceView.GetUrl();
                        source2 = string.Empty;
                        destinationView = null;
                        try
                        {
                            mappedItemsCount++;
                            viewComment = "";

                            // The source web-relative prefix is stripped unless the source web is
                            // the root. There the prefix equals the separator, and Replace would
                            // remove every separator. Example: view URL "/sites/a/Lists/X/v.aspx"
                            // with prefix "/sites/a" becomes "/Lists/X/v.aspx", and fromPath is
                            // the source web URL followed by that.
                            if (!String.Equals(FieldMappingSource.GetWebRelativeUrl(), Strings.UrlSeparator()))
                            {
                                source = source.Replace(FieldMappingSource.GetWebRelativeUrl(), "");
                            }

                            // The separator is inserted only when the stripped path lacks a
                            // leading one, so the joined path has exactly one at the seam.
                            if (source.StartsWith(Strings.UrlSeparator()))
                                fromPath = FieldMappingSource.GetSPWeb().GetUrl() + source;
                            else
                                fromPath = FieldMappingSource.GetSPWeb().GetUrl() + Strings.UrlSeparator() + source;

                            fromSourceContext = FieldMappingSource.GetFullUrl();

                            fromTitle = sourceView.GetListTitle();

                            toSourceContext = SiteSettings.GetFullUrl();
                            // doConvert marks the ViewUpdater path, where the finally block judges
                            // success by viewError instead of by destinationView.
                            if (useCsomApi && SiteSettings.GetSPWeb().GetServerInfo().GetSPVersion() == SPVersionFamily.Version14)
                            {
                                doConvert = true;
                                source2 = ViewUpdater.CopyView(SiteSettings.GetFullUrl(), sourceView, ref viewError);
                                if (!String.Equals(FieldMappingSource.GetWebRelativeUrl(), Strings.UrlSeparator()))
                                {
                                    source2 = source2.Replace(SiteSettings.GetWebRelativeUrl(), "");
                                }
                            }
                            else
                            {
                                doConvert = false;
                                // A null result from the target list's CopyView is counted as a
                                // failure in the finally block.
                                destinationView = SiteSettings.GetSPList().CopyView(sourceView);
                                if (destinationView != null)
                                {
                                    source2 = destinationView.GetUrl();
                                    if (!String.Equals(FieldMappingSource.GetWebRelativeUrl(), Strings.UrlSeparator()))
                                    {
                                        source2.Replace(SiteSettings.GetWebRelativeUrl(), "");
                                    }
                                }
                            }
                        }
                        catch (Exception exception)
                        {
                            // The exception is logged and its message kept in errors. The finally
                            // block still classifies and reports the view, and on the CopyView
                            // path destinationView is still null, so the view is reported as
                            // failed.
                            ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.ViewMigrationFailed(), exception.Message);
                            errors = exception.Message;
                        }
                        finally
                        {
                            // A view fails when the CopyView path returned no view or the
                            // ViewUpdater path left text in viewError. Any other outcome is
                            // treated as success.
                            if (destinationView == null && !doConvert)
                            {
                                failedViews++;
                                reportNumber = -5;
                                itemLink = Strings.ViewNotMigrated();
                            }
                            else if (doConvert && !string.IsNullOrEmpty(viewError))
                            {
                                failedViews++;
                                reportNumber = -5;
                                itemLink = Strings.ViewNotMigrated();
                                errors = viewError;
                            }
                            else
                            {
                                source = source.Replace(FieldMappingSource.GetListTitle(), SiteSettings.GetListTitle());

                                // GetLeftPart(UriPartial.Authority) keeps only the scheme, host
                                // and port of the target web URL, so toPath is that authority
                                // followed by source2 read as a server-relative path.
                                uri = new Uri(SiteSettings.GetSPWeb().GetUrl());
                                if (source2.StartsWith(Strings.UrlSeparator(), StringComparison.InvariantCultureIgnoreCase))
                                    toPath = uri.GetLeftPart(UriPartial.Authority) + source2;
                                else
                                    toPath = uri.GetLeftPart(UriPartial.Authority) + Strings.UrlSeparator() + source2;

                                try
                                {
                                    // If migrateViewReferenceList is null, no pair is recorded. A
                                    // failure while adding a pair is logged and does not stop the
                                    // row from being reported.
                                    if (migrateViewReferenceList != null)
                                    {
                                        map = new MigrationGroup();
                                        map.srcCon = FieldMappingSource;
                                        map.dstCon = SiteSettings;
                                        map.mapFromPath = fromPath;
                                        map.mapToPath = toPath;
                                        migrateViewReferenceList.Add(map);
                                    }
                                }
                                catch (Exception exception)
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.ViewReferenceLogSource(), Strings.ViewReferenceAddFailed(), exception.Message);
                                }
                                // MapViewReferences runs for every successful view, whether or not
                                // a pair was added to migrateViewReferenceList.
                                MapViewReferences(FieldMappingSource.GetSPWeb(), SiteSettings.GetSPWeb(), fromPath, toPath);
                                sourceListName = sourceView.GetListTitle();
                                // Success starts with code 3. Membership in ignoreView takes
                                // precedence and gives the exists comment. Code 1 with the
                                // migrated comment applies only when the view is not in ignoreView
                                // and usedItemViews is true.
                                reportNumber = 3;
                                if (ViewCollection.ignoreView.Contains(sourceView))
                                {
                                    itemLink = Strings.ViewExistsComment();
                                }
                                else if (ViewCollection.usedItemViews)
                                {
                                    reportNumber = 1;
                                    itemLink = Strings.ViewMigrated();
                                }
                                // Counts every successful view, including those in ignoreView.
                                migratedViewCount++;
                            }
                            // Sits in finally, so each view gets exactly one row whether the copy
                            // succeeded, failed or threw.
                            UpdateReportItemLevel();
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Catches exceptions raised outside the per-view try, such as inside a finally
                // block. Such an exception ends the loop, so the remaining views are neither
                // copied nor reported.
                ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.ViewsMigrationFailed(), exception.Message);
            }
        }

        /// <summary>
        /// Handles views that already exist in the target, which ViewCollection.mapError pairs as
        /// source view to target view. With the overwrite option it hands off to
        /// OverwriteExistingViews. Otherwise each pair becomes a duplicate row with code 2 and is
        /// counted in failedViews, and the target view is not changed.
        /// </summary>
        private void MapExistingViews()
        {
            try
            {
                if (ExportConfig.Metadata.viewOption == MetadataSettings.ExistingViewSettingsOptions.Overwrite)
                {
                    OverwriteExistingViews();
                }
                else if (ViewCollection.mapError.Count > 0)
                {
                    SPView existingView;
                    string source;
                    MigrationGroup map;

                    foreach (KeyValuePair<SPView, SPView> pair in ViewCollection.mapError)
                    {
                        existingView = pair.Key;
                        source = pair.Key.GetUrl();
                        viewComment = "";
                        // Substring cuts the source web-relative prefix by its length, which
                        // requires the view URL to begin with that prefix. Unlike the Replace in
                        // MigrateSourceViews, it also cuts for a root web, where one leading
                        // character is removed. Example: the 8-character "/sites/a" on
                        // "/sites/a/Lists/X/v.aspx" leaves "/Lists/X/v.aspx"; with root "/" it
                        // leaves "Lists/X/v.aspx" and the separator is added back below.
                        source = source.Substring(FieldMappingSource.GetWebRelativeUrl().Length);

                        if (source.StartsWith(Strings.UrlSeparator()))
                            fromPath = FieldMappingSource.GetSPWeb().GetUrl() + source;
                        else
                            fromPath = FieldMappingSource.GetSPWeb().GetUrl() + Strings.UrlSeparator() + source;
                        fromSourceContext = FieldMappingSource.GetFullUrl();
                        fromTitle = existingView.GetListTitle();
                        toSourceContext = SiteSettings.GetFullUrl();
                        // The target path is built from the paired target view's URL, not from the
                        // source view.
                        source = pair.Value.GetUrl();

                        // The replace only happens when the target web is not the root, so the
                        // separators in the path are kept.
                        if (!String.Equals(SiteSettings.GetWebRelativeUrl(), Strings.UrlSeparator()))
                        {
                            source = source.Replace(SiteSettings.GetWebRelativeUrl(), "");
                        }
                        if (source.StartsWith(Strings.UrlSeparator()))
                            toPath = SiteSettings.GetSPWeb().GetUrl() + source;
                        else
                            toPath = SiteSettings.GetSPWeb().GetUrl() + Strings.UrlSeparator() + source;

                        try
                        {
                            if (migrateViewReferenceList != null)
                            {
                                map = new MigrationGroup();
                                map.srcCon = FieldMappingSource;
                                map.dstCon = SiteSettings;
                                map.mapFromPath = fromPath;
                                map.mapToPath = toPath;
                                migrateViewReferenceList.Add(map);
                            }
                        }
                        catch (Exception exception)
                        {
                            ExportLogger.GetInstance().WriteToLog(Strings.ViewReferenceLogSource(), Strings.ViewReferenceAddFailed(), exception.Message);
                        }

                        sourceListName = existingView.GetListTitle();

                        // Code 2 with the duplicate comment is counted in failedViews even though
                        // nothing is copied.
                        reportNumber = 2;
                        itemLink = Strings.DuplicateViewComment();
                        failedViews++;
                        UpdateReportItemLevel();
                    }//end of foreach
                }
            }
            catch (Exception exception)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.ExistingViewsMappingFailed(), exception.Message);
            }
        }

        /// <summary>
        /// Replaces existing target views with their source views for each pair in mapError and
        /// writes one row per pair. A pair is copied fresh when all its columns exist in the target
        /// and destination.IsSourceView() is true; otherwise the destination is overwritten in
        /// place. Success gets code 3 and is counted in ignoredViews, and failure gets code -5 and
        /// is counted in failedViews.
        /// </summary>
        private void OverwriteExistingViews()
        {
            bool isSuccess = true;
            string errorMessage = string.Empty;
            try
            {
                // Same guard as MigrateSourceViews, so no pair is touched when views are not
                // selected or there is nothing to map.
                if (ExportConfig.Metadata.ExportSharePointViews != ViewSettingsOption.ViewNotSelected && ViewCollection != null && ViewCollection.mapError.Count > 0)
                {
                    SPView source;
                    SPView destination;
                    string sourceUrl;
                    bool isMappedView;

                    foreach (KeyValuePair<SPView, SPView> pair in ViewCollection.mapError)
                    {
                        source = pair.Key;
                        destination = pair.Value;

                        sourceUrl = pair.Key.GetUrl();
                        isMappedView = false;
                        // isSuccess is reset for each view so that one failed overwrite does not
                        // mark the rest as failed. errorMessage is reset too, so the ViewUpdater
                        // calls start with empty text.
                        isSuccess = true;
                        errorMessage = string.Empty;
                        try
                        {
                            mappedItemsCount++;
                            viewComment = "";
                            // isMappedView stays false unless both tests pass. IsSourceView is not
                            // called at all when a column is missing.
                            if (AreAllColumnsMapped(source, destination))
                            {
                                isMappedView = destination.IsSourceView();
                            }
                            // If the URL is shorter than the prefix, Substring throws. The catch
                            // below then reports the view as not overwritten.
                            sourceUrl = sourceUrl.Substring(FieldMappingSource.GetWebRelativeUrl().Length);
                            if (sourceUrl.StartsWith(Strings.UrlSeparator()))
                                fromPath = FieldMappingSource.GetSPWeb().GetUrl() + sourceUrl;
                            else
                                fromPath = FieldMappingSource.GetSPWeb().GetUrl() + Strings.UrlSeparator() + sourceUrl;

                            fromSourceContext = FieldMappingSource.GetFullUrl();

                            fromTitle = source.GetListTitle();

                            toSourceContext = SiteSettings.GetFullUrl();
                            // Same API split as MigrateSourceViews. Only the ViewUpdater branch
                            // reports failure through errorMessage; the other branch can fail only
                            // by throwing.
                            if (useCsomApi && SiteSettings.GetSPWeb().GetServerInfo().GetSPVersion() == SPVersionFamily.Version14)
                            {
                                if (isMappedView)
                                {
                                    ViewUpdater.CopyView(SiteSettings.GetFullUrl(), source, ref errorMessage);
                                }
                                else
                                {
                                    ViewUpdater.OverwriteView(SiteSettings.GetFullUrl(), source, ref errorMessage);
                                }
                                if (!string.IsNullOrEmpty(errorMessage))
                                {
                                    isSuccess = false;
                                }
                            }
                            else
                            {
                                if (isMappedView)
                                {
                                    SiteSettings.GetSPList().CopyView(source);
                                }
                                else
                                {
                                    destination.OverwriteWith(source);
                                }
                            }

                        }//end of try
                        catch (Exception exception)
                        {
                            isSuccess = false;
                            errorMessage = exception.Message;
                            ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.ViewOverwriteFailed(), exception.Message);
                        }
                        finally
                        {
                            // On the ViewUpdater path, a non-empty errorMessage sets isSuccess to
                            // false, as does a thrown exception; either makes the row report as
                            // not overwritten.
                            if (isSuccess)
                            {
                                // toPath comes from the destination view's URL, with the target
                                // web-relative prefix removed unless the target web is the root.
                                sourceUrl = destination.GetUrl();
                                if (!String.Equals(SiteSettings.GetWebRelativeUrl(), Strings.UrlSeparator()))
                                {
                                    sourceUrl = sourceUrl.Replace(SiteSettings.GetWebRelativeUrl(), "");
                                }

                                if (sourceUrl.StartsWith(Strings.UrlSeparator()))
                                    toPath = SiteSettings.GetSPWeb().GetUrl() + sourceUrl;
                                else
                                    toPath = SiteSettings.GetSPWeb().GetUrl() + Strings.UrlSeparator() + sourceUrl;
                                MapViewReferences(FieldMappingSource.GetSPWeb(), SiteSettings.GetSPWeb(), fromPath, toPath);
                                sourceListName = source.GetListTitle();
                                reportNumber = 3;
                                itemLink = Strings.ViewExistsComment();
                                // A successful overwrite is counted in ignoredViews, not in
                                // migratedViewCount.
                                ignoredViews++;
                            }
                            else
                            {
                                failedViews++;
                                reportNumber = -5;
                                sourceListName = source.GetListTitle();
                                itemLink = Strings.ViewNotOverwritten();
                                // errors receives either the ViewUpdater text or the exception
                                // message, whichever set isSuccess to false.
                                errors = errorMessage;
                            }
                            UpdateReportItemLevel();
                        }
                    }//end of foreach
                }
            }
            catch (Exception exception)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.ViewOverwriteFailed(), exception.Message);
            }
        }
        #endregion

        #region private bool AreAllColumnsMapped(SPView sourceView, SPView destinationView)
        /// <summary>
        /// Returns true when every field of sourceView's view fields is matched in the target, by
        /// counting matches and comparing the count with the number of fields. An empty field list
        /// gives 0 == 0 and so returns true. Each column is first matched by internal name across
        /// all target fields. A column still unmatched then falls back to name lookups on the
        /// target fields.
        /// </summary>
        private bool AreAllColumnsMapped(SPView sourceView, SPView destinationView)
        {
            bool isMapped = false;
            int mappedColumns = 0;
            // The filters are created only when first needed and then reused. They are bound to
            // matcher, whose Column is reassigned on each pass, so each filter always tests the
            // current source column.
            Func<MappingColumns, bool> internalNameFilter = null;
            Func<MappingColumns, bool> displayNameFilter = null;
            ColumnMatcher matcher = new ColumnMatcher();

            foreach (ColumnDefinition sourceColumn in sourceView.GetViewFields())
            {
                matcher.Column = sourceColumn;
                bool isMissing = true;
                foreach (ColumnDefinition destinationColumn in SiteSettings.GetFields())
                {
                    string destinationName = destinationColumn.GetInternalName();
                    // The mapping template is consulted only when it is loaded and its configured
                    // name is non-empty, and in this phase only in internal-name mode.
                    if (ColumnMappingTemplate != null && ExportConfig.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        if (ExportConfig.Lookup.UseInternalNameForMapping)
                        {
                            if (internalNameFilter == null)
                            {
                                internalNameFilter = matcher.MatchesInternalName;
                            }
                            // The template mappings for the source column are queried again for
                            // every target column.
                            IEnumerable<MappingColumns> internalNameMatches = ColumnMappingTemplate.ColumnMapping.columns.Where(internalNameFilter);
                            if (internalNameMatches != null && internalNameMatches.Count() > 0)
                            {
                                foreach (MappingColumns mapping in internalNameMatches)
                                {
                                    // When a mapping for this source column names this target
                                    // column, compared without regard to case, destinationName
                                    // takes the source's own internal name. The comparison below
                                    // then succeeds, and this target column counts as the match.
                                    if (string.Compare(destinationColumn.GetInternalName(), mapping.Destination, StringComparison.InvariantCultureIgnoreCase) == 0)
                                    {
                                        destinationName = matcher.Column.GetInternalName();
                                    }
                                }
                            }
                        }
                    }
                    // string.Equals compares ordinally and with case. The break stops at the first
                    // match, so a column counts at most once in this phase.
                    if (string.Equals(matcher.Column.GetInternalName(), destinationName))
                    {
                        mappedColumns++;
                        isMissing = false;
                        break;
                    }
                }
                // Fallback candidates are the column's display name and, in display-name mode,
                // each distinct template destination for this column.
                if (isMissing)
                {
                    List<string> candidateNames = new List<string>();
                    candidateNames.Add(matcher.Column.GetDisplayName());
                    if (ColumnMappingTemplate != null && ExportConfig.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        if (!ExportConfig.Lookup.UseInternalNameForMapping)
                        {
                            if (displayNameFilter == null)
                            {
                                displayNameFilter = matcher.MatchesDisplayName;
                            }
                            IEnumerable<MappingColumns> displayNameMatches = ColumnMappingTemplate.ColumnMapping.columns.Where(displayNameFilter);
                            if (displayNameMatches != null && displayNameMatches.Count() > 0)
                            {
                                foreach (MappingColumns mapping in displayNameMatches)
                                {
                                    if (!candidateNames.Contains(mapping.Destination))
                                    {
                                        candidateNames.Add(mapping.Destination);
                                    }
                                }
                            }
                        }
                    }
                    // Each candidate found by GetFieldByName adds one. If both the display name
                    // and a template destination are found, one view field adds two.
                    foreach (string candidateName in candidateNames)
                    {
                        if (SiteSettings.GetFields().GetFieldByName(candidateName) != null)
                        {
                            mappedColumns++;
                        }
                    }
                }
            }
            // Example: 4 view fields, 3 matched by internal name and 1 by display name, gives 4 ==
            // 4, so the result is true. If that last candidate is not found, the count is 3 and
            // the result is false.
            if (mappedColumns == sourceView.GetViewFields().Count)
            {
                isMapped = true;
            }
            return isMapped;
        }
        #endregion

        #region private void MigratePermissions(bool isAddRoleAssignment, bool isCustomScript)
        /// <summary>
        /// Copies list permissions and group owners from the source web to the target web. It runs
        /// only when permission migration is enabled, destinationListPermission is not null and the
        /// two web URLs differ. The flag is kept in addRoleAssignment. isCustomScript skips
        /// MigrateListPermissions. Any exception is logged, and the remaining steps are skipped.
        /// </summary>
        private void MigratePermissions(bool isAddRoleAssignment, bool isCustomScript)
        {
            try
            {
                addRoleAssignment = isAddRoleAssignment;
                if (ExportConfig.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate && destinationListPermission != null && !FieldMappingSource.GetSPWeb().GetUrl().Equals(SiteSettings.GetSPWeb().GetUrl()))
                {
                    // The context switch applies to Version15 and later targets. The flag is
                    // recomputed at the end of this block.
                    if (SiteSettings.GetSPWeb().GetServerInfo().GetSPVersion() >= SPVersionFamily.Version15)
                    {
                        SiteSettings.RequestManager.SetContextToSharePoint(true);
                    }

                    // Source permissions are read according to the source version. Version14 with
                    // a GroupResolver uses GetListRoleDefinition. Version15 and later use
                    // GetRoleAssignments. Version12 calls CancelTokenIssue first. Any other case,
                    // including Version14 without a GroupResolver, leaves sourceListPermission as
                    // it was.
                    if (FieldMappingSource.GetSPWeb().GetServerInfo().GetSPVersion() == SPVersionFamily.Version14 && GroupResolver != null)
                    {
                        sourceListPermission = GroupResolver.GetListRoleDefinition(FieldMappingSource.GetFullUrl());
                    }
                    else if (FieldMappingSource.GetSPWeb().GetServerInfo().GetSPVersion() >= SPVersionFamily.Version15)
                    {
                        sourceListPermission = FieldMappingSource.GetRoleAssignments();
                    }
                    else if (FieldMappingSource.GetSPWeb().GetServerInfo().GetSPVersion() == SPVersionFamily.Version12)
                    {
                        FieldMappingSource.CancelTokenIssue();
                        sourceListPermission = FieldMappingSource.GetRoleAssignments();
                    }

                    // Administrator permission is added only when role assignments are being added
                    // and NotExistsAdministrator is true.
                    if (isAddRoleAssignment && ConnectionSettings.NotExistsAdministrator())
                    {
                        SiteSettings.GetSPWeb().AddAdministratorPermissionForList();
                    }
                    if (ExportConfig.PermissionSettings.migrateUserAndUserGroups != SPPermissionSettings.PermissionOption.DoNotMigrate)
                    {
                        // isPermissionGroupsAdded is set before the work starts, so group owners
                        // are handled once per importer across calls, even if this attempt throws.
                        if (isAddRoleAssignment && !isPermissionGroupsAdded)
                        {
                            isPermissionGroupsAdded = true;
                            BreakInheritanceCallback reportProgress = new BreakInheritanceCallback(this, null, true);
                            ConnectionSettings.GetDelimiters(reportProgress);
                            ConnectionSettings.MergeGroupsById(reportProgress);
                            if (GroupMappings.Count > 0)
                            {
                                ClientContext clientContextDestination;
                                Group destinationGroup;
                                Principal ownerGroup;
                                string errorMessage;
                                // Each GroupMappings key is a source group and its value is the
                                // owner group name. The owner is set through the client object
                                // model when both ConnectionSettings and ItemLookup are Version15
                                // or later, using a context for the target web. Otherwise the
                                // compatibility call is used.
                                foreach (KeyValuePair<PrincipalSource, string> maps in GroupMappings)
                                {
                                    if (ConnectionSettings.GetServerInfo().GetSPVersion() >= SPVersionFamily.Version15 && ItemLookup.GetServerInfo().GetSPVersion() >= SPVersionFamily.Version15)
                                    {
                                        clientContextDestination = ClientContextFactory2.GetClientContext(SiteSettings.GetSPWeb().GetUrl());
                                        destinationGroup = clientContextDestination.Web.SiteGroups.GetByName(maps.Key.GetName());
                                        ownerGroup = clientContextDestination.Web.SiteGroups.GetByName(maps.Value);
                                        destinationGroup.Owner = ownerGroup;
                                        destinationGroup.Update();
                                        clientContextDestination.ExecuteQuery();
                                    }
                                    else
                                    {
                                        errorMessage = string.Empty;
                                        // errorMessage is cleared on each pass. On a false result,
                                        // itemLink gets a message naming the group and its owner,
                                        // the message is logged, and the loop goes on to the next
                                        // mapping.
                                        if (!SiteSettings.GetSPWeb().SetGroupOwnerOMCompatiblity(maps.Key.GetName(), maps.Value, Strings.DefaultGroupDescription(), maps.Key.GetUsers(), ref errorMessage))
                                        {
                                            itemLink = Strings.GroupOwnerUpdateFailedPrefix() + maps.Key.GetName() + Strings.GroupOwnerUpdateFailedMiddle() + maps.Value + Strings.GroupOwnerUpdateFailedSuffix();
                                            ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.GroupMigrationFailed(), itemLink);
                                        }
                                    }
                                }
                            }
                            ConnectionSettings.ReleaseDelimiters(reportProgress);
                        }
                    }
                    if (!isCustomScript)
                    {
                        MigrateListPermissions();
                    }

                    // The context flag ends up true only when useCsomApi is false and
                    // ItemOptions.UseCsomApi is true.
                    SiteSettings.RequestManager.SetContextToSharePoint(!useCsomApi && ExportConfig.ItemOptions.UseCsomApi);
                }
            }
            catch (Exception exception)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.PermissionMigrationFailed(), exception.Message);
            }
        }
        #endregion

        #region private void MigrateGroupPermissions()
        /// <summary>
        /// Does the same group-owner update as MigratePermissions, but against ItemLookup and with
        /// no once-only flag, so it runs on every call. It is gated on the ConnectionSettings and
        /// ItemLookup URLs differing, and it always sets addRoleAssignment to true.
        /// </summary>
        private void MigrateGroupPermissions()
        {
            try
            {
                addRoleAssignment = true;
                if (ExportConfig.PermissionSettings.option != SPPermissionSettings.PermissionOption.DoNotMigrate && !ConnectionSettings.GetUrl().Equals(ItemLookup.GetUrl()))
                {
                    // Administrator permission is added whenever NotExistsAdministrator is true,
                    // with no check of a role-assignment flag.
                    if (ConnectionSettings.NotExistsAdministrator())
                    {
                        ItemLookup.AddAdministratorPermissionForList();
                    }

                    if (ExportConfig.PermissionSettings.migrateUserAndUserGroups != SPPermissionSettings.PermissionOption.DoNotMigrate)
                    {
                        BreakInheritanceCallback reportProgress = new BreakInheritanceCallback(this, null, true);
                        ConnectionSettings.GetDelimiters(reportProgress);
                        ConnectionSettings.MergeGroupsById(reportProgress);
                        if (GroupMappings.Count > 0)
                        {
                            ClientContext clientContextDestination;
                            Group destinationGroup;
                            Principal ownerGroup;
                            string errorMessage;
                            foreach (KeyValuePair<PrincipalSource, string> maps in GroupMappings)
                            {
                                // Both sides must be Version15 or later for the client object
                                // model path, and the context is opened on ItemLookup's URL.
                                if (ConnectionSettings.GetServerInfo().GetSPVersion() >= SPVersionFamily.Version15 && ItemLookup.GetServerInfo().GetSPVersion() >= SPVersionFamily.Version15)
                                {
                                    clientContextDestination = ClientContextFactory2.GetClientContext(ItemLookup.GetUrl());
                                    destinationGroup = clientContextDestination.Web.SiteGroups.GetByName(maps.Key.GetName());
                                    ownerGroup = clientContextDestination.Web.SiteGroups.GetByName(maps.Value);
                                    destinationGroup.Owner = ownerGroup;
                                    destinationGroup.Update();
                                    clientContextDestination.ExecuteQuery();
                                }
                                else
                                {
                                    errorMessage = string.Empty;
                                    if (!ItemLookup.SetGroupOwnerOMCompatiblity(maps.Key.GetName(), maps.Value, Strings.DefaultGroupDescription(), maps.Key.GetUsers(), ref errorMessage))
                                    {
                                        itemLink = Strings.GroupOwnerUpdateFailedPrefix() + maps.Key.GetName() + Strings.GroupOwnerUpdateFailedMiddle() + maps.Value + Strings.GroupOwnerUpdateFailedSuffix();
                                        ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.GroupPermissionMigrationFailed(), itemLink);
                                    }
                                }
                            }
                        }
                        ConnectionSettings.ReleaseDelimiters(reportProgress);
                    }
                }
            }
            catch (Exception exception)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.GroupPermissionMigrationFailed(), exception.Message);
            }
        }
        #endregion

        #region private void MigrateGroupPermission(bool isAddRoleAssignment, PrincipalSource permissionGroup)
        /// <summary>
        /// Looks up the group by name in ItemLookup. If none is found, the group is handled as new
        /// by MigrateNewGroupPermission; otherwise MigrateUserGroup gets both the source group and
        /// the found group. A failed lookup is logged.
        /// </summary>
        private void MigrateGroupPermission(bool isAddRoleAssignment, PrincipalSource permissionGroup)
        {
            try
            {
                PrincipalSource groupInDestination = ItemLookup.GetGroupByName(permissionGroup.GetName());
                if (groupInDestination == null)
                {
                    MigrateNewGroupPermission(isAddRoleAssignment, permissionGroup);
                }
                else
                {
                    MigrateUserGroup(isAddRoleAssignment, permissionGroup, groupInDestination);
                }
            }
            catch (Exception exception)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.GroupPermissionLookupFailed(), exception.Message);
            }
        }
        #endregion

        #region private void MigrateNewGroupPermission(bool isAddRoleAssignment, PrincipalSource permissionGroup)
        /// <summary>
        /// Sets the report fields first: toPath becomes ItemLookup's URL, and sourceListName and
        /// fromTitle become the group name. It then calls MigrateUser with ItemLookup as the target
        /// and the given flag.
        /// </summary>
        private void MigrateNewGroupPermission(bool isAddRoleAssignment, PrincipalSource permissionGroup)
        {
            try
            {
                string errorMessage = string.Empty;
                toPath = ItemLookup.GetUrl();
                sourceListName = permissionGroup.GetName();
                fromTitle = permissionGroup.GetName();
                MigrateUser(permissionGroup, ItemLookup, isAddRoleAssignment, ref errorMessage);
            }
            catch (Exception exception)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(), Strings.GroupMigrationFailed(), exception.Message);
            }
        }
        #endregion
    }
}
