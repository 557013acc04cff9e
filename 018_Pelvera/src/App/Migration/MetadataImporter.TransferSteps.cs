/*
 * Carries out the destination-side steps of a migration: creating or reusing a top-level site,
 * creating or reusing the folder or document set for each source folder, and the per-file create,
 * upload, check-in, publish and version-deletion calls. The methods pass their outcome mostly
 * through shared instance fields. They fill report fields such as resultCode, statusMessage,
 * errorMessage, warningMessage and the source and destination paths, and WriteReportEntry then
 * records one row from those fields. Each Run*Step wrapper turns an exception, or a false result
 * from its call, into false and overwrites errorMessage with a step-specific failure text plus any
 * exception text. HandleExistingItem and HandleExistingFolder apply the configured existing-item
 * option once per item through the existingItemHandled flag. FinishItemTransfer closes an item by
 * assembling rule messages and, when ShouldAbortOnWarnings is set, writes the report row and
 * returns false.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Web.Services.Protocols;
using AuthModels;
using Encryption;
using Logging;
using SharePointObjects;
using Telemetry;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.Model.ItemOptions;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHandler
    {
        /// <summary>
        /// Creates or reuses the destination site when the configuration asks for a top-level site.
        /// Returns true only when a site was created, or an existing one was found while
        /// sSiteTemplate is non-empty. When CreateTopLevelSite is off, nothing runs and the method
        /// returns false without writing a report entry.
        /// </summary>
        private bool ExportSite(string sSiteTemplate)
        {
            SharePointObjects.ExportRequest spSourceSite = null;
            SharePointObjects.ExportRequest spcsDestiSiteToUse = null;
            bool bReturn = false;
            SiteCreationDetails siteCreationDetails = null;
            bool bSiteExists = false;
            new ContextProvider(UserCredentials, BuildRequestToken(), AuthenticationMode, ExportConfig.SourceSite.Provider, connectionOptions);
            // Uses the fallback credentials and the destination provider; the SharePointListClient
            // instances built below receive this context.
            ContextProvider destinationContext = new ContextProvider(FallbackCredentials, BuildRequestToken(), FallbackAuthenticationMode, ExportConfig.DestinationSite.Provider, connectionOptions);
            try
            {
                // spSourceSite is used to look up and create the site, while spcsDestiSiteToUse
                // supplies the title, URL, description, language and permission settings for it.
                spSourceSite = ItemLookup;
                spcsDestiSiteToUse = ConnectionSettings;
                if (ExportConfig.SiteOptions.CreateTopLevelSite)
                {
                    sourcePath = sourceSiteUrl;
                    objectType = Strings.SiteObjectType();
                    destinationPath = destinationSiteUrl;
                    // Called after the path fields are set, the same order ExportFile and
                    // InitializeItem keep.
                    UrlToExport();
                    // && binds tighter than ||, so creation proceeds when ViewUpdater is non-null
                    // and connected, or when the source version family is above SP2010; otherwise
                    // the else branch reports creation as unsupported.
                    if (ViewUpdater != null && ViewUpdater.IsConnected || spSourceSite.Version().GetSPVersionFamily() > SPVersionFamily.SP2010)
                    {
                        siteCreationDetails = new SiteCreationDetails();
                        // A non-null result means a site with the destination title already
                        // exists; its URL replaces destinationSiteUrl, and template mapping and
                        // creation are skipped.
                        SharePointObjects.ExportRequest spSite = spSourceSite.ExistingSite(spcsDestiSiteToUse.GetTitle());
                        if (spSite != null)
                        {
                            bSiteExists = true;
                            destinationSiteUrl = spSite.GetUrl();
                        }

                        string siteUrl = string.Empty;
                        // With a parent, only the last path segment of the destination URL becomes
                        // the new site's URL; with / as the separator, a URL ending in
                        // sites/hr/team yields team.
                        if (spcsDestiSiteToUse.GetParent() != null)
                        {
                            siteUrl = spcsDestiSiteToUse.GetUrl().Substring(spcsDestiSiteToUse.GetUrl().LastIndexOf(Strings.PathSeparator()) + 1);
                        }
                        else
                        {
                            // Without a parent, the title itself serves as the URL segment.
                            siteUrl = spcsDestiSiteToUse.GetTitle();
                        }

                        // Template mapping runs only when the template list is loaded and no site
                        // with that title exists; otherwise sSiteTemplate keeps the caller's
                        // value.
                        if (p_templates != null && !bSiteExists)
                        {
                            string mappedTemplate = string.Empty;
                            // Selects the Code of current templates whose NameBtn equals the
                            // requested template; only the first match is used below.
                            IEnumerable<string> templateCodes = from SiteTemplate templat in p_templates
                                                                where templat.Current && templat.NameBtn == sSiteTemplate
                                                                select templat.Code;

                            if (templateCodes.Any())
                            {
                                mappedTemplate = templateCodes.First();
                                // If MapTemplate returns an empty string, sSiteTemplate is left as
                                // passed in and creation uses the unmapped name.
                                mappedTemplate = MapTemplate(spcsDestiSiteToUse.GetUrl(), mappedTemplate);
                                if (!string.IsNullOrEmpty(mappedTemplate))
                                {
                                    // The mapped value is matched against Description, and the
                                    // Name of the first current match becomes the template used
                                    // for creation.
                                    IEnumerable<string> newTemplates = from SiteTemplate templat in p_templates
                                                                       where templat.Current && templat.Description == mappedTemplate
                                                                       select templat.Name;
                                    if (newTemplates.Any())
                                    {
                                        sSiteTemplate = newTemplates.First();
                                    }
                                    else
                                    {
                                        // No template carries the mapped description: a failure is
                                        // recorded and sSiteTemplate is cleared, so the creation
                                        // branch below is skipped and bReturn stays false.
                                        resultCode = -1;
                                        statusMessage = Strings.SiteCreationFailedStatus();
                                        bReturn = false;
                                        sSiteTemplate = string.Empty;

                                        // Four possible messages, chosen by two tests: whether the
                                        // mapping option is the no-mapping option, and whether the
                                        // destination is SP2007.
                                        if (ExportConfig.GetTemplateMappingOption() == Strings.NoTemplateMappingOption())
                                        {
                                            if (ConnectionSettings.Version().GetSPVersionFamily() == SPVersionFamily.SP2007)
                                            {
                                                errorMessage = Strings.TemplateNotFoundOnSp2007Message();
                                            }
                                            else
                                            {
                                                errorMessage = Strings.TemplateNotFoundMessage();
                                            }
                                        }
                                        else
                                        {
                                            if (ConnectionSettings.Version().GetSPVersionFamily() == SPVersionFamily.SP2007)
                                            {
                                                errorMessage = Strings.TemplateMappingMissingOnSp2007Message();
                                            }
                                            else
                                            {
                                                errorMessage = Strings.TemplateMappingMissingMessage();
                                            }
                                        }
                                        WriteReportEntry();
                                    }
                                }
                            }
                        }

                        string sErrorDes = string.Empty;
                        string sSiteId = string.Empty;

                        // Creation needs both a missing site and a template that survived mapping;
                        // an existing site with a non-empty template goes to the else-if branch
                        // below.
                        if (!bSiteExists && sSiteTemplate != string.Empty)
                        {
                            // siteCreationDetails is consumed only by the CreateWeb path; the
                            // CreateSite path passes the same values as separate arguments. Quick
                            // launch is always switched off.
                            siteCreationDetails.SiteUrl = siteUrl;
                            siteCreationDetails.Language = spcsDestiSiteToUse.GetLanguage();
                            siteCreationDetails.SiteDescription = spcsDestiSiteToUse.GetDescription();
                            siteCreationDetails.SiteName = spcsDestiSiteToUse.GetTitle();
                            siteCreationDetails.Template = sSiteTemplate;
                            siteCreationDetails.QuickLaunchEnabled = false;
                            siteCreationDetails.UniquePermissions = spcsDestiSiteToUse.HasUniquePermissions();
                            // Above SP2010 the site is created through spSourceSite. Otherwise the
                            // condition at the top could only have passed through a non-null,
                            // connected ViewUpdater, so CreateWeb has a live client here.
                            if (spSourceSite.Version().GetSPVersionFamily() > SPVersionFamily.SP2010)
                            {
                                sSiteId = spSourceSite.CreateSite(spcsDestiSiteToUse.GetTitle(), spcsDestiSiteToUse.GetDescription(), sSiteTemplate, siteUrl, spcsDestiSiteToUse.GetLanguage(), spcsDestiSiteToUse.HasUniquePermissions(), ref sErrorDes);
                            }
                            else
                            {
                                sSiteId = ViewUpdater.CreateWeb(spSourceSite.GetId().ToString(), siteCreationDetails, out sErrorDes);
                            }
                            // ViewUpdater is rebuilt for the returned id before sErrorDes is
                            // checked, so it is replaced on both success and failure.
                            ViewUpdater = new SharePointListClient(sSiteId, spSourceSite.GetCredentials(), destinationContext, spSourceSite.Version());

                            // An empty error description is the only success signal; sSiteId is
                            // not checked separately.
                            if (sErrorDes == string.Empty)
                            {
                                siteCreated = true;
                                // lSiteIds keeps each created site id once, even if the same id
                                // comes back twice.
                                if (!lSiteIds.Contains(sSiteId))
                                {
                                    lSiteIds.Add(sSiteId);
                                }

                                resultCode = 1;
                                statusMessage = Strings.SiteCreatedStatus();
                                bReturn = true;
                                // From here on, destinationSiteUrl holds the value returned by the
                                // creation call.
                                destinationSiteUrl = sSiteId;
                            }
                            else
                            {
                                resultCode = -1;
                                statusMessage = Strings.SiteCreationFailedStatus();
                                errorMessage = sErrorDes;
                            }
                        }
                        else if (sSiteTemplate != string.Empty)
                        {
                            // Existing site: nothing is created, and the client is bound to the
                            // URL found by ExistingSite.
                            bReturn = true;
                            ViewUpdater = new SharePointListClient(destinationSiteUrl, spSourceSite.GetCredentials(), destinationContext, spSourceSite.Version());
                        }
                    }
                    else
                    {
                        // Reached when there is neither a connected ViewUpdater nor a source newer
                        // than SP2010.
                        resultCode = -1;
                        statusMessage = Strings.SiteCreationFailedStatus();
                        errorMessage = Strings.SiteCreationNotSupportedMessage();
                    }
                    // Writes one report row for the site attempt, using whichever status and error
                    // fields were set above.
                    WriteReportEntry();
                }
            }
            catch (Exception ex)
            {
                // Exceptions are only logged, and the method returns false; no report row is
                // written for them.
                bReturn = false;
                ExportLogger.GetInstance().WriteToLog(Strings.SiteExportLogSource(), Strings.ExportSiteLogMethod(), ex.Message);
            }
            return bReturn;
        }

        /// <summary>
        /// Creates or reuses, at the destination, the folder or document set for source item em
        /// under parent f2v. h5 returns the destination item, and n is true only when a folder or
        /// document set was newly created. When gm is false, nothing happens and the method returns
        /// true with h5 equal to f2v.
        /// </summary>
        private bool ExportFile(ExportItem em, ExportItem f2v, bool gm, out ExportItem h5, out bool n)
        {
            bool bReturn = false;
            bool bDown = false;
            string sSPError;
            bool bSend = false;
            bool bStatusReset = false;
            bool bFileExists = false;
            bool bFileFromSendTo = false;

            // Giving the out values their defaults first means they are assigned on every path,
            // including early exceptions.
            h5 = f2v;
            string localUrl = string.Empty;
            n = false;

            try
            {
                try
                {
                    bDown = false;
                    itemProperties = em.GetProperties();
                    if (gm)
                    {
                        WriteIntoLogEntry(em.FullPath());
                        string sName = GetValidName(em.GetFileName());
                        // The destination URL is the parent URL plus the name produced by
                        // GetValidName, joined by the path separator.
                        string sRelativeUrl = string.Concat(f2v.Url(), Strings.PathSeparator(), sName);

                        // When the parent has its own parent and a content type whose id starts
                        // with the document set id (case-insensitive), the URL is built from
                        // SendTo instead, and localUrl keeps that value for document set creation.
                        if (f2v.ParentFolder() != null && f2v.GetContentType() != null && f2v.GetContentType().Id.StartsWith(Strings.DocumentSetContentTypeId(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            localUrl = SendTo;
                            sRelativeUrl = string.Concat(localUrl, Strings.PathSeparator(), sName);
                            bFileFromSendTo = true;
                        }

                        // h5 may not exist yet; Exists() is checked further down before anything
                        // is created.
                        h5 = SiteSettings.GetItem(sName, sRelativeUrl);

                        // Report fields are reset for this item. InitializeItem below sets most of
                        // them again, and destinationPath is moved to h5's own path once creation
                        // or reuse succeeds.
                        objectType = Strings.FolderObjectType();
                        sourcePath = em.FullPath();
                        sourceParentPath = em.ParentFolder().FullPath();
                        sourceName = em.GetTitle();
                        destinationPath = h5.ParentFolder().FullPath();
                        destinationParentPath = h5.ParentFolder().FullPath();
                        destinationName = h5.GetTitle();
                        resultCode = 0;
                        errorMessage = string.Empty;
                        extraMessage = string.Empty;
                        statusMessage = string.Empty;
                        sourceApprovalState = Strings.NotApplicable();
                        destinationApprovalState = Strings.NotApplicable();
                        defaultApprovalState = Strings.NotApplicable();
                        startTime = DateTime.Now;
                        ClearItemStatus();
                        UrlToExport();

                        // Without the SendTo route, document sets are created under h5's parent
                        // folder URL.
                        if (!bFileFromSendTo)
                        {
                            localUrl = h5.ParentFolder().Url();
                        }

                        // InitializeItem as shown always returns true, so this block runs whenever
                        // gm is set and no earlier call has thrown.
                        if (InitializeItem(h5, em))
                        {
                            bSend = false;
                            sSPError = string.Empty;
                            // bDown marks that a report row is owed; the outer finally writes it.
                            bDown = true;

                            string sStatus1 = string.Empty;
                            try
                            {
                                if (!h5.Exists())
                                {
                                    // From here on, bFileExists works as the document-set flag. A
                                    // missing item becomes a document set only when the current
                                    // content type is a document set type and ViewUpdater is
                                    // verified; otherwise it becomes a plain folder.
                                    if (currentContentType != null && currentContentType.Id.StartsWith(Strings.DocumentSetContentTypeId(), StringComparison.InvariantCultureIgnoreCase) && ViewUpdater != null && ViewUpdater.IsVerified)
                                    {
                                        bFileExists = true;
                                    }
                                    else
                                    {
                                        bFileExists = false;
                                    }

                                    // The content type id given to the create calls falls back to
                                    // the folder content type id when no current content type is
                                    // set.
                                    if (currentContentType != null)
                                    {
                                        sStatus1 = currentContentType.Id;
                                    }
                                    else
                                    {
                                        sStatus1 = Strings.FolderContentTypeId();
                                    }

                                    if (bFileExists)
                                    {
                                        // On SP2013 with a connected ViewUpdater, the document set
                                        // is created through the client at localUrl, and its error
                                        // text lands in sSPError. Otherwise h5 creates it
                                        // directly.
                                        if (ViewUpdater != null && ViewUpdater.IsConnected && ItemLookup.Version().GetSPVersionFamily() == SPVersionFamily.SP2013)
                                        {
                                            bReturn = ViewUpdater.CreateDocumentSet(localUrl, sStatus1, sName, true, ref sSPError);
                                        }
                                        else
                                        {
                                            bReturn = h5.CreateDocumentSet(sStatus1);
                                        }
                                    }
                                    else
                                    {
                                        bReturn = h5.CreateFolder(sStatus1);
                                    }

                                    // On success, bStatusReset marks a newly created document set
                                    // and bSend marks any new creation; these two flags drive all
                                    // the status choices in the finally block.
                                    if (bReturn)
                                    {
                                        destinationPath = h5.FullPath();
                                        if (bFileExists)
                                        {
                                            bStatusReset = true;
                                        }
                                        bSend = true;
                                    }
                                }
                                else
                                {
                                    // An existing item counts as success. A list base template of
                                    // 117 sets isWorkflowList.
                                    bReturn = true;
                                    destinationPath = h5.FullPath();
                                    if (SiteSettings.GetBaseTemplate() == 117)
                                    {
                                        isWorkflowList = true;
                                    }
                                    if (currentContentType != null && currentContentType.Id.StartsWith(Strings.DocumentSetContentTypeId(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        bFileExists = true;
                                    }
                                    // Before an existing item is reused in a versioned or
                                    // moderated list, a version is captured. It is approved unless
                                    // moderation is on and approvalStatus is non-zero.
                                    if (h5.GetListItem().IsVersioningEnabled() || h5.GetListItem().IsModerationEnabled())
                                    {
                                        bool bApproved = true;
                                        if (h5.GetListItem().IsModerationEnabled())
                                        {
                                            if (approvalStatus == 0)
                                            {
                                                bApproved = true;
                                            }
                                            else
                                            {
                                                bApproved = false;
                                            }
                                        }
                                        // The capture is skipped while lastVersionedUrl holds a
                                        // value; it is set just below, so later calls skip it
                                        // unless other code clears the field.
                                        if (string.IsNullOrEmpty(lastVersionedUrl))
                                        {
                                            ViewUpdater.CaptureVersion(h5.GetListItem(), h5.GetListItem().GetId(), h5.RelativeUrl, bApproved, string.Empty, ref sSPError);
                                        }
                                        h5.RefreshItem();
                                        lastVersionedUrl = h5.RelativeUrl;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                bReturn = false;
                                // The message is kept so the finally block can append it to
                                // errorMessage.
                                sSPError = ex.Message;
                                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogSource(), Strings.ExportFileLogMethod(), sSPError);
                            }
                            finally
                            {
                                // The finally block builds the report fields for every outcome of
                                // the creation attempt above, whether it succeeded, failed or
                                // threw.
                                bool bSubfolderReplicate = false;
                                if (bReturn)
                                {
                                    resultCode = 1;
                                    // New document set gives DocumentSetCreatedStatus with n true;
                                    // existing document set gives DocumentSetExistsStatus; new
                                    // folder gives CreatedStatus with n true; existing folder
                                    // gives ExistsStatus.
                                    if (bFileExists)
                                    {
                                        if (bStatusReset)
                                        {
                                            statusMessage = Strings.DocumentSetCreatedStatus();
                                            n = true;
                                        }
                                        else
                                        {
                                            statusMessage = Strings.DocumentSetExistsStatus();
                                        }
                                    }
                                    else if (bSend)
                                    {
                                        statusMessage = Strings.CreatedStatus();
                                        n = true;
                                    }
                                    else
                                    {
                                        statusMessage = Strings.ExistsStatus();
                                    }
                                    // Only successful items record a URL mapping, are counted in
                                    // exportedCount and usage tracking, and have their duration
                                    // logged.
                                    RecordUrlMapping(FieldMappingSource.GetParent(), SiteSettings.GetParent(), em.FullPath(), h5.FullPath());
                                    UsageTracker.BeforeObjectProcess();
                                    UsageTracker.TrackObject(SiteUrl, ListName, ExportConfig.SelectedExportContent());
                                    UsageTracker.AfterObjectProcessComplete();
                                    exportedCount++;
                                    LogItemDuration(em.FullPath(), startTime, transferSize, Strings.FolderDurationLabel());
                                    // With folder content types exported and no folder or extra
                                    // rule active (or a permission rule active), existing folders
                                    // and existing document sets get CreatedWithoutMetadataStatus
                                    // and the replicate flag, while new items keep their status.
                                    // With those rules active, new items get the flag and existing
                                    // ones get an exists-without-metadata status. With
                                    // DoNotExport, only newly created folders or document sets get
                                    // the flag.
                                    if (ColumnMappingTemplate.MetadataSettings.FolderContentTypeOption != ContentTypeOptions.DoNotExport)
                                    {
                                        // Read as (!isFolderRuleActive && !isExtraRuleActive) ||
                                        // isPermissionRuleActive, because && binds tighter than
                                        // ||.
                                        if (!isFolderRuleActive && !isExtraRuleActive || isPermissionRuleActive)
                                        {
                                            if (!bSend && !bFileExists)
                                            {
                                                bSubfolderReplicate = true;
                                                statusMessage = Strings.CreatedWithoutMetadataStatus();
                                            }
                                            else if (!bStatusReset)
                                            {
                                                if (bFileExists)
                                                {
                                                    bSubfolderReplicate = true;
                                                    statusMessage = Strings.CreatedWithoutMetadataStatus();
                                                }
                                            }
                                        }
                                        else if (bSend || bStatusReset)
                                        {
                                            bSubfolderReplicate = true;
                                        }
                                        else if (bFileExists)
                                        {
                                            statusMessage = Strings.DocumentSetExistsWithoutMetadataStatus();
                                        }
                                        else
                                        {
                                            statusMessage = Strings.FolderExistsWithoutMetadataStatus();
                                        }
                                    }
                                    else if (bSend && !bFileExists)
                                    {
                                        bSubfolderReplicate = true;
                                    }
                                    else if (bStatusReset)
                                    {
                                        if (bFileExists)
                                        {
                                            bSubfolderReplicate = true;
                                        }
                                    }
                                    // Folder metadata is applied to every successful item, whether
                                    // or not bSubfolderReplicate was set.
                                    ApplyFolderMetadata(h5);
                                }
                                else
                                {
                                    resultCode = -1;
                                    // The failure text depends on whether a document set or a
                                    // plain folder was attempted.
                                    if (bFileExists)
                                    {
                                        statusMessage = Strings.DocumentSetCreationFailedStatus();
                                    }
                                    else
                                    {
                                        statusMessage = Strings.FolderCreationFailedStatus();
                                    }
                                    // sSPError was set to empty before the try, so only a real
                                    // error from creation or the catch block is appended here.
                                    if (sSPError != string.Empty)
                                    {
                                        errorMessage = AppendMessage(sSPError, errorMessage);
                                    }
                                }
                                // The rule header is written at most once, guarded by
                                // ruleHeaderWritten; the current rule text is then logged and
                                // added to errorMessage.
                                if (isRuleEvaluationEnabled)
                                {
                                    if (!ruleHeaderWritten && isListItemActive)
                                    {
                                        ruleHeaderWritten = true;
                                        WriteRuleHeader();
                                    }
                                    if (currentListTitle != string.Empty)
                                    {
                                        LogRuleMessage(matchedRow, currentListTitle);
                                        errorMessage = AppendMessage(errorMessage, string.Concat(Strings.RuleMessagePrefix(), currentListTitle));
                                    }
                                }

                                // Each of the next four texts goes to errorMessage when its mode
                                // flag is set, and to warningMessage otherwise. A separator is
                                // inserted only when the target is non-empty and does not already
                                // end with one: errorMessage A plus text B gives A, separator, B;
                                // errorMessage A followed by a separator plus B gives no doubled
                                // separator.
                                if (!string.IsNullOrEmpty(rawRuleText))
                                {
                                    if (isCacheLoaded)
                                    {
                                        if (errorMessage != string.Empty && !errorMessage.EndsWith(Strings.MessageSeparator()))
                                        {
                                            errorMessage += Strings.MessageSeparator();
                                        }
                                        errorMessage += rawRuleText;
                                    }
                                    else
                                    {
                                        if (warningMessage != string.Empty && !warningMessage.EndsWith(Strings.MessageSeparator()))
                                        {
                                            warningMessage += Strings.MessageSeparator();
                                        }
                                        warningMessage += rawRuleText;
                                    }
                                }
                                if (!string.IsNullOrEmpty(sourceLabel))
                                {
                                    if (isLegacyMode)
                                    {
                                        if (errorMessage != string.Empty && !errorMessage.EndsWith(Strings.MessageSeparator()))
                                        {
                                            errorMessage += Strings.MessageSeparator();
                                        }
                                        errorMessage += sourceLabel;
                                    }
                                    else
                                    {
                                        if (warningMessage != string.Empty && !warningMessage.EndsWith(Strings.MessageSeparator()))
                                        {
                                            warningMessage += Strings.MessageSeparator();
                                        }
                                        warningMessage += sourceLabel;
                                    }
                                }
                                if (!string.IsNullOrEmpty(ruleWarning))
                                {
                                    if (isDraftMode)
                                    {
                                        if (errorMessage != string.Empty && !errorMessage.EndsWith(Strings.MessageSeparator()))
                                        {
                                            errorMessage += Strings.MessageSeparator();
                                        }
                                        errorMessage += ruleWarning;
                                    }
                                    else
                                    {
                                        if (warningMessage != string.Empty && !warningMessage.EndsWith(Strings.MessageSeparator()))
                                        {
                                            warningMessage += Strings.MessageSeparator();
                                        }
                                        warningMessage += ruleWarning;
                                    }
                                }
                                if (!string.IsNullOrEmpty(approvalComment))
                                {
                                    if (isPublishMode)
                                    {
                                        if (errorMessage != string.Empty && !errorMessage.EndsWith(Strings.MessageSeparator()))
                                        {
                                            errorMessage += Strings.MessageSeparator();
                                        }
                                        errorMessage += approvalComment;
                                    }
                                    else
                                    {
                                        if (warningMessage != string.Empty && !warningMessage.EndsWith(Strings.MessageSeparator()))
                                        {
                                            warningMessage += Strings.MessageSeparator();
                                        }
                                        warningMessage += approvalComment;
                                    }
                                }
                                // When the extra rule is active, the web URL label and
                                // currentWebUrl are added to errorMessage.
                                if (isExtraRuleActive)
                                {
                                    if (errorMessage != string.Empty && !errorMessage.EndsWith(Strings.MessageSeparator()))
                                    {
                                        errorMessage += Strings.StatusSeparator();
                                    }
                                    errorMessage = string.Concat(errorMessage, Strings.WebUrlLabel(), currentWebUrl);
                                }
                                if (approvalDetail != string.Empty)
                                {
                                    errorMessage = AppendMessage(errorMessage, string.Concat(Strings.ApprovalLabel(), approvalDetail));
                                }

                                // The with-warnings suffix is added only to replicated successes
                                // whose errorMessage has non-blank text.
                                if (bSubfolderReplicate && resultCode > 0 && errorMessage.Trim() != string.Empty)
                                {
                                    statusMessage += Strings.WithWarningsSuffix();
                                }
                            }
                        }
                    }
                    else
                    {
                        // With gm false, no report row is written, because bDown stays false.
                        bReturn = true;
                    }
                }
                catch (Exception ex)
                {
                    // An exception here is logged and swallowed, and the method returns whatever
                    // bReturn held at that point.
                    ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogSource(), Strings.ExportFileLogMethod(), ex.Message);
                }
            }
            finally
            {
                // A report row is written only once the item reached initialization, so failures
                // before that point leave only a log line.
                if (bDown)
                {
                    WriteReportEntry();
                }
            }
            return bReturn;
        }

        /// <summary>
        /// Fills the report fields for destination e and source f, loads folder properties for
        /// ordinary lists, applies item metadata and adds the rule outcome to currentListTitle.
        /// Always returns true.
        /// </summary>
        private bool InitializeItem(ExportItem e, ExportItem f)
        {
            string st = f.FullPath();
            e.FullPath();
            ClearItemStatus();
            // Items of the special list are reported with their own object type, and they also
            // skip LoadFolderProperties below.
            objectType = ListName != Strings.SpecialListName() ? Strings.FolderObjectType() : Strings.SpecialListObjectType();
            sourcePath = st;
            sourceParentPath = f.ParentFolder().FullPath();
            destinationPath = e.ParentFolder().FullPath();
            destinationParentPath = e.ParentFolder().FullPath();
            resultCode = 0;
            errorMessage = string.Empty;
            statusMessage = string.Empty;
            warningMessage = string.Empty;
            startTime = DateTime.Now;
            UrlToExport();

            if (ListName != Strings.SpecialListName())
            {
                LoadFolderProperties(st);
            }

            ApplyItemMetadata(e, f);

            // Rule text is added only when evaluation is on, no list item is active and a rule set
            // exists; the folder message takes precedence over the item message.
            if (isRuleEvaluationEnabled && !isListItemActive && ruleSet != null)
            {
                if (isFolderRuleActive)
                {
                    currentListTitle = AppendMessage(Strings.FolderRuleMessage(), currentListTitle);
                }
                else
                {
                    currentListTitle = AppendMessage(Strings.ItemRuleMessage(), currentListTitle);
                }
            }
            return true;
        }

        /// <summary>
        /// Returns the result of Create. A false result or an exception makes it return false and
        /// replaces errorMessage with CreateFailedMessage, plus the detail separator and exception
        /// text when an exception occurred. A plain false return therefore leaves only
        /// CreateFailedMessage.
        /// </summary>
        private bool RunCreateStep(DocumentFile em)
        {
            bool yesExists = true;
            string sError = string.Empty;
            try
            {
                yesExists = em.Create();
            }
            catch (Exception ex)
            {
                sError = ex.Message;
                yesExists = false;
            }
            finally
            {
                if (!yesExists)
                {
                    errorMessage = Strings.CreateFailedMessage();
                    if (sError != string.Empty)
                    {
                        errorMessage = errorMessage + Strings.ErrorDetailSeparator() + sError;
                    }
                }
            }
            return yesExists;
        }

        /// <summary>
        /// Same pattern as RunCreateStep around StartverificationOfDeletion, with
        /// UploadFailedMessage. For a SoapException, the inner text of its Detail node becomes the
        /// error text instead of the exception message.
        /// </summary>
        private bool RunUploadStep(DocumentFile em)
        {
            bool yesExists = true;
            string sError = string.Empty;
            try
            {
                yesExists = em.StartverificationOfDeletion();
            }
            catch (SoapException soEx)
            {
                sError = soEx.Detail.InnerText;
                yesExists = false;
            }
            catch (Exception ex)
            {
                sError = ex.Message;
                yesExists = false;
            }
            finally
            {
                if (!yesExists)
                {
                    errorMessage = Strings.UploadFailedMessage();
                    if (sError != string.Empty)
                    {
                        errorMessage = errorMessage + Strings.ErrorDetailSeparator() + sError;
                    }
                }
            }
            return yesExists;
        }

        /// <summary>
        /// CheckIn returns nothing, so success here means only that it did not throw. The comment
        /// is built from itemStatus with line breaks left unescaped.
        /// </summary>
        private bool RunCheckInStep(DocumentFile em)
        {
            bool yesExists = true;
            string sError = string.Empty;
            string sComment = string.Empty;
            try
            {
                sComment = ReplaceCheckInComment(itemStatus, false);
                em.CheckIn(sComment);
            }
            catch (Exception ex)
            {
                sError = ex.Message;
                yesExists = false;
                sComment = ReplaceCheckInComment(itemStatus, false);
            }

            finally
            {
                if (!yesExists)
                {
                    errorMessage = Strings.CheckInFailedMessage();
                    if (sError != string.Empty)
                    {
                        errorMessage = errorMessage + Strings.ErrorDetailSeparator() + sError;
                    }
                }
            }
            return yesExists;
        }

        /// <summary>
        /// Same as RunCheckInStep, but passes the given CheckInType through to CheckIn.
        /// </summary>
        private bool RunCheckInStepTyped(DocumentFile em, CheckInType cit)
        {
            bool yesExists = true;
            string sError = string.Empty;
            string sComment = string.Empty;
            try
            {
                sComment = ReplaceCheckInComment(itemStatus, false);
                em.CheckIn(sComment, cit);
            }
            catch (Exception ex)
            {
                sError = ex.Message;
                yesExists = false;
            }

            finally
            {
                if (!yesExists)
                {
                    errorMessage = Strings.CheckInFailedMessage();
                    if (sError != string.Empty)
                    {
                        errorMessage = errorMessage + Strings.ErrorDetailSeparator() + sError;
                    }
                }
            }
            return yesExists;
        }

        /// <summary>
        /// Calls GetExistingAttachmentsWithComment with the check-in comment; only an exception
        /// counts as failure and produces PublishFailedMessage.
        /// </summary>
        private bool RunPublishStep(DocumentFile em)
        {
            bool yesExists = true;
            string sError = string.Empty;
            string sComment = string.Empty;
            try
            {
                sComment = ReplaceCheckInComment(itemStatus, false);
                em.GetExistingAttachmentsWithComment(sComment);
            }
            catch (Exception ex)
            {
                sError = ex.Message;
                yesExists = false;
            }

            finally
            {
                if (!yesExists)
                {
                    errorMessage = Strings.PublishFailedMessage();
                    if (sError != string.Empty)
                    {
                        errorMessage = errorMessage + Strings.ErrorDetailSeparator() + sError;
                    }
                }
            }
            return yesExists;
        }

        /// <summary>
        /// Only the Custom comment option triggers token replacement; any other option returns e
        /// unchanged. The site URL token becomes SiteUrl and the source comment token becomes
        /// WorkFlowId. A null e under the Custom option makes Replace throw, and the catch then
        /// returns an empty string.
        /// </summary>
        private string ReplaceCheckInComment(string e, bool f)
        {
            string result = string.Empty;
            string workflowId = WorkFlowId;
            try
            {
                result = e;
                if (ExportConfig.FileOptions.CheckInCommentOption == CheckInCommentOptions.Custom)
                {
                    if (f)
                    {
                        // With f true, raw line breaks in the template are escaped before the
                        // tokens are inserted, so escaping the inserted values is handled
                        // separately below.
                        result = result.Replace(Strings.LineBreak(), Strings.EscapedLineBreak());
                        result = result.Replace(Strings.SiteUrlToken(), SiteUrl);
                        // A WorkFlowId that already contains the escaped form is inserted as is;
                        // otherwise its raw line breaks are escaped first.
                        if (workflowId.Contains(Strings.EscapedLineBreak()))
                        {
                            result = result.Replace(Strings.SourceCommentToken(), workflowId);
                        }
                        else
                        {
                            result = result.Replace(Strings.SourceCommentToken(), workflowId.Replace(Strings.LineBreak(), Strings.EscapedLineBreak()));
                        }
                    }
                    else
                    {
                        result = result.Replace(Strings.SiteUrlToken(), SiteUrl);
                        result = result.Replace(Strings.SourceCommentToken(), workflowId);
                    }
                }
            }
            catch (Exception ex)
            {
                result = string.Empty;
                ExportLogger.GetInstance().WriteToLog(Strings.ImporterLogSource(), Strings.CheckInCommentLogMethod(), ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Same pattern around DeleteAllVersions on a DocumentFile, with VersionFailedMessage.
        /// </summary>
        private bool RunVersionStep(DocumentFile em)
        {
            bool yesExists = true;
            string sError = string.Empty;
            try
            {
                yesExists = em.DeleteAllVersions();
            }
            catch (Exception ex)
            {
                sError = ex.Message;
                yesExists = false;
            }
            finally
            {
                if (!yesExists)
                {
                    errorMessage = Strings.VersionFailedMessage();
                    if (sError != string.Empty)
                    {
                        errorMessage = errorMessage + Strings.ErrorDetailSeparator() + sError;
                    }
                }
            }
            return yesExists;
        }

        /// <summary>
        /// Same pattern around DeleteAllVersions on a FileItem, with OverwriteFailedMessage.
        /// HandleExistingItem calls it for the Overwrite option.
        /// </summary>
        private bool RunOverwriteStep(FileItem em)
        {
            bool yesExists = true;
            string sError = string.Empty;
            try
            {
                yesExists = em.DeleteAllVersions();
            }
            catch (Exception ex)
            {
                sError = ex.Message;
                yesExists = false;
            }
            finally
            {
                if (!yesExists)
                {
                    errorMessage = Strings.OverwriteFailedMessage();
                    if (sError != string.Empty)
                    {
                        errorMessage = errorMessage + Strings.ErrorDetailSeparator() + sError;
                    }
                }
            }
            return yesExists;
        }

        /// <summary>
        /// Same pattern around DeleteAllVersions on an ExportItem, but joined with
        /// AddErrorSeparator. HandleExistingFolder calls it for the Overwrite option.
        /// </summary>
        private bool RunAddStep(ExportItem em)
        {
            bool yesExists = true;
            string sError = string.Empty;
            try
            {
                yesExists = em.DeleteAllVersions();
            }
            catch (Exception ex)
            {
                sError = ex.Message;
                yesExists = false;
            }
            finally
            {
                if (!yesExists)
                {
                    errorMessage = Strings.AddFailedMessage();
                    if (sError != string.Empty)
                    {
                        errorMessage = errorMessage + Strings.AddErrorSeparator() + sError;
                    }
                }
            }
            return yesExists;
        }

        /// <summary>
        /// Applies the existing-item option to file em. Returns false only when the Overwrite
        /// deletion fails; in that case it writes the report row itself, with code -3, and counts
        /// dSize as processed.
        /// </summary>
        private bool HandleExistingItem(FileItem em, double dSize)
        {
            // A missing destination item is reported as created, with code 1, and marks the item
            // as handled.
            if (!em.Exists())
            {
                existingItemHandled = true;
                resultCode = 1;
                statusMessage = Strings.ItemCreatedStatus();
            }
            else if (!existingItemHandled)
            {
                existingItemHandled = true;
                ExistingItemSettingsOptions optex = ExportConfig.ItemOptions.Option;
                if (optex == ExistingItemSettingsOptions.Overwrite)
                {
                    if (!RunOverwriteStep(em))
                    {
                        // After this failure the caller receives false and should not write
                        // another row; isListRuleActive is set for later steps.
                        resultCode = -3;
                        statusMessage = Strings.ItemDeleteFailedStatus();
                        WriteReportEntry();
                        processedSize += dSize;
                        UrlToExport();
                        isListRuleActive = true;
                        return false;
                    }
                    // After a successful deletion, the item status is reset and isDateRuleActive
                    // is cleared before the item is reported as overwritten, with code 3.
                    em.ResetStatus();
                    isDateRuleActive = false;
                    resultCode = 3;
                    statusMessage = Strings.ItemOverwrittenStatus();
                }
            }
            else if (ExportConfig.ItemOptions.Option == ExistingItemSettingsOptions.Overwrite)
            {
                // Later calls for an already handled item only restate the overwrite, with code 3,
                // when the option is Overwrite.
                resultCode = 3;
                statusMessage = Strings.ItemOverwrittenAgainStatus();
            }
            return true;
        }

        /// <summary>
        /// Folder counterpart of HandleExistingItem, without the overwritten-again branch. A null e
        /// or folder skips the created case; under Overwrite, RunAddStep then throws internally on
        /// a null e and reports the failure.
        /// </summary>
        private bool HandleExistingFolder(ExportItem e, double x)
        {
            if (e != null && e.GetFolder() != null && !e.GetFolder().Exists())
            {
                existingItemHandled = true;
                resultCode = 1;
                statusMessage = Strings.CreatedStatus();
            }
            else if (!existingItemHandled)
            {
                existingItemHandled = true;
                ExistingItemSettingsOptions optex = ExportConfig.ItemOptions.Option;
                if (optex == ExistingItemSettingsOptions.Overwrite)
                {
                    if (!RunAddStep(e))
                    {
                        resultCode = -3;
                        statusMessage = Strings.FolderDeleteFailedStatus();
                        WriteReportEntry();
                        processedSize += x;
                        UrlToExport();
                        isListRuleActive = true;
                        return false;
                    }
                    isDateRuleActive = false;
                    resultCode = 3;
                    statusMessage = Strings.FolderOverwrittenStatus();
                }
            }
            return true;
        }

        /// <summary>
        /// Closes a file transfer: resets migration state, records the destination and the version
        /// of an existing item, and applies row metadata. It then builds the rule status. When
        /// ShouldAbortOnWarnings is set, it writes the report row, counts dSize and returns false;
        /// otherwise it returns true and writes nothing.
        /// </summary>
        private bool FinishItemTransfer(FileItem em, string sRowData, double dSize)
        {
            startTime = DateTime.Now;
            ResetMigrationState();
            destinationPath = em.ParentFolder().FullPath();
            // isDateRuleActive holds whether the destination file already existed; only then is
            // its version stored in defaultApprovalState.
            isDateRuleActive = em.Exists();
            if (isDateRuleActive)
            {
                defaultApprovalState = em.Version().ToString();
            }
            ApplyRowMetadata(em, sRowData);
            // Because this is set to true just before the test below, the skipped-or-transferred
            // choice depends only on the folder and item rule flags.
            isWebRuleActive = true;
            // Gives code -10 with AbortedStatus, but only when no status has been set yet.
            if (ShouldAbortOnWarnings && statusMessage == string.Empty)
            {
                resultCode = -10;
                statusMessage = Strings.AbortedStatus();
            }
            if (isRuleEvaluationEnabled && !isListItemActive && ruleSet != null)
            {
                if (!isWebRuleActive || isFolderRuleActive || isItemRuleActive)
                {
                    currentListTitle = AppendMessage(Strings.SkippedByRuleMessage(), currentListTitle);
                }
                else
                {
                    currentListTitle = AppendMessage(Strings.TransferredByRuleMessage(), currentListTitle);
                }
            }
            // An empty status becomes the rule header with code -10; otherwise a separator is
            // added and the code is kept. Example: after the abort above, the status becomes
            // AbortedStatus, separator, ItemRuleStatus, and the code stays -10. With both item and
            // folder rules active, the folder status follows the item status after another
            // separator.
            if (isItemRuleActive)
            {
                if (statusMessage == string.Empty)
                {
                    resultCode = -10;
                    statusMessage = Strings.ItemRuleHeader();
                }
                else
                {
                    statusMessage += Strings.StatusSeparator();
                }
                statusMessage += Strings.ItemRuleStatus();
            }
            if (isFolderRuleActive)
            {
                if (statusMessage == string.Empty)
                {
                    resultCode = -10;
                    statusMessage = Strings.FolderRuleHeader();
                }
                else
                {
                    statusMessage += Strings.StatusSeparator();
                }
                statusMessage += Strings.FolderRuleStatus();
            }
            // Mirrors ExportFile's message assembly, except that each text is added to
            // errorMessage only when its own mode flag is set. Nothing goes to warningMessage on
            // this path.
            if (ShouldAbortOnWarnings)
            {
                if (isRuleEvaluationEnabled)
                {
                    if (!ruleHeaderWritten && isListItemActive)
                    {
                        ruleHeaderWritten = true;
                        WriteRuleHeader();
                    }
                    if (!string.IsNullOrEmpty(currentListTitle))
                    {
                        LogRuleMessage(matchedRow, currentListTitle);
                        errorMessage = AppendMessage(errorMessage, string.Concat(Strings.RuleMessagePrefix(), currentListTitle));
                    }
                }
                if (!string.IsNullOrEmpty(rawRuleText) && isCacheLoaded)
                {
                    if (errorMessage != string.Empty && !errorMessage.EndsWith(Strings.MessageSeparator()))
                    {
                        errorMessage += Strings.MessageSeparator();
                    }
                    errorMessage += rawRuleText;
                }
                if (!string.IsNullOrEmpty(sourceLabel) && isLegacyMode)
                {
                    if (errorMessage != string.Empty && !errorMessage.EndsWith(Strings.MessageSeparator()))
                    {
                        errorMessage += Strings.MessageSeparator();
                    }
                    errorMessage += sourceLabel;
                }
                if (!string.IsNullOrEmpty(ruleWarning) && isDraftMode)
                {
                    if (errorMessage != string.Empty && !errorMessage.EndsWith(Strings.MessageSeparator()))
                    {
                        errorMessage += Strings.MessageSeparator();
                    }
                    errorMessage += ruleWarning;
                }
                if (!string.IsNullOrEmpty(approvalComment) && isPublishMode)
                {
                    if (errorMessage != string.Empty && !errorMessage.EndsWith(Strings.MessageSeparator()))
                    {
                        errorMessage += Strings.MessageSeparator();
                    }
                    errorMessage += approvalComment;
                }
                if (isExtraRuleActive)
                {
                    if (errorMessage != string.Empty && !errorMessage.EndsWith(Strings.MessageSeparator()))
                    {
                        errorMessage += Strings.StatusSeparator();
                    }
                    errorMessage = string.Concat(errorMessage, Strings.WebUrlLabel(), currentWebUrl);
                }
                if (approvalDetail != string.Empty)
                {
                    errorMessage = AppendMessage(errorMessage, string.Concat(Strings.ApprovalLabel(), approvalDetail));
                }
                // The destination name is cleared for the aborted row, and the size counts as
                // processed before the row is written.
                destinationName = string.Empty;
                processedSize += dSize;
                WriteReportEntry();
                UrlToExport();
                return false;
            }
            return true;
        }
    }
}
