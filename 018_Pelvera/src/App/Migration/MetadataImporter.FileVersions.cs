/*
 * Exports one source file to a destination, first its selected history versions and then its
 * current version, and writes report rows for failures, limits and files that are not copied. It
 * also holds helpers that find or create a destination sub-site, open a destination web, look up a
 * renamed child item and find or create the destination list. The methods share state through
 * instance fields. The report fields (status, errorMessage, statusMessage, URLs, labels) are
 * filled and then written by WriteReportRow. ViewUpdater is replaced by ConnectToSite and used by
 * EnsureSiteExists. SiteSettings is set by ResolveDestinationList and read by ExportFileVersions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using AuthModels;
using Encryption;
using Logging;
using Pelvera.SharePoint.Remoting;
using VersionType = Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHandler
    {
        /// <summary>
        /// Export the file versions of the given file.
        /// </summary>
        /// <param name="sourceWeb">The source item</param>
        /// <param name="sourceFile">The source file</param>
        /// <param name="destWeb">The destination item</param>
        /// <param name="isIncludeVersions">Defines whether or not to export file versions</param>
        /// <param name="fileSizeMB">The file size</param>
        /// <param name="resultRow">The result row</param>
        private void ExportFileVersions(ExportItem sourceWeb, FileItem sourceFile, 
            ExportItem destWeb, bool isIncludeVersions, double fileSizeMB, 
            out ExportItem resultRow)
        {
            // result holds only the outcome of the most recent UploadFile call. isException
            // decides whether a finally block writes a report row. isPendingExport is true from
            // the moment the item is resolved until an upload call finishes. isLimitReached is set
            // at most once, when the current-version export is blocked.
            bool result = false;
            bool isException = false;
            bool isPendingExport = false;
            bool isLimitReached = false;

            // resultRow starts as destWeb, so the out parameter is assigned on every path,
            // including when versions are excluded or an exception is thrown. ResolveExistingItem
            // and UploadFile may replace it through ref.
            resultRow = destWeb;
            // Counts uploads starting at 1 and is passed to CanExportItem before each version. For
            // example, after two uploads the check receives 3.
            int currVersionCount = 1;

            // CSOM is used only when the importer is not SOAP-only and the item options enable it.
            // It is set before any request goes through destWeb.
            destWeb.RequestManager.SetUseCsom(!isSoapOnly && ExportConfig.ItemOptions.UseCsomApi);

            try
            {
                sourceWebId = sourceWeb.GetId();
                sourceWebTitle = sourceWeb.GetTitle();
                ResetFolderState(sourceFile);
                // When versions are not included, nothing is uploaded and result becomes true.
                // isPendingExport stays false, so the outer finally still records timing and
                // usage.
                if (isIncludeVersions)
                {
                    // Each report field is reset before ResetReportRow so values from a previously
                    // processed file or step cannot appear in this row.
                    reportAction = Strings.ActionVersionCheck();
                    sourceSiteUrl = sourceWeb.GetFullUrl();
                    sourceUrl = sourceWeb.GetParent().GetFullUrl();
                    sourceItemPath = sourceWeb.GetTitle();
                    targetUrl = resultRow.GetFullUrl();
                    targetParentUrl = resultRow.GetFullUrl();
                    targetTitle = resultRow.GetTitle();
                    status = 0;
                    errorMessage = "";
                    remarks = string.Empty;
                    comments = "";
                    statusMessage = "";
                    sizeText = Strings.NoProcess();
                    versionLabel = Strings.NoProcess();
                    defaultApprovalState = Strings.NoProcess();
                    processStartTime = DateTime.Now;
                    ResetReportRow();
                    RefreshProgress();
                    // The file is exported only when ResolveExistingItem returns true. Otherwise
                    // nothing is pending, and the finally records timing and writes a row only if
                    // an exception was flagged.
                    if (ResolveExistingItem(sourceWeb, destWeb, fileSizeMB, ref resultRow))
                    {
                        try
                        {
                            // Marked pending before any export work. It is cleared only after an
                            // UploadFile call returns. If every version is skipped, or an upload
                            // throws, the outer finally reports the file as not copied.
                            isPendingExport = true;
                            sourceFile.Refresh();
                            processedFileCount++;

                            reportAction = Strings.ActionFileCopy();
                            sourceSiteUrl = sourceWeb.GetFullUrl();
                            sourceUrl = sourceFile.GetParent().GetFullUrl();
                            sourceItemPath = ResolveSourceUrl(sourceFile);
                            targetUrl = destWeb.GetFullUrl();
                            targetParentUrl = destWeb.GetFullUrl();
                            status = 0;
                            errorMessage = "";
                            remarks = string.Empty;
                            comments = "";
                            statusMessage = "";
                            sizeText = Strings.NoProcess();
                            versionLabel = Strings.NoProcess();
                            defaultApprovalState = Strings.NoProcess();
                            processStartTime = DateTime.Now;
                            // The history loop runs only when the version type is not
                            // LatestVersion and the source web's family is SP2007 or later.
                            // Otherwise only the current version below is considered.
                            if (ExportConfig.FileOptions.VersionType != VersionType.LatestVersion && sourceFile.GetParentList().GetParentWeb().GetVersion().GetFamily() >= SPVersionFamily.SP2007)
                            {
                                using (FileVersionCollection fileVersions = sourceFile.GetVersions())
                                {
                                    // For LastNVersions the counter starts at Count - N + 1 and is
                                    // decremented before each version is checked. For example,
                                    // with 10 versions and N = 3 it starts at 8, the first version
                                    // is checked with 7 and the tenth with -2. For other types it
                                    // starts at Count and is never changed.
                                    int tempCounter = fileVersions.Count;

                                    if (ExportConfig.FileOptions.VersionType == VersionType.LastNVersions)
                                    {
                                        tempCounter -= ExportConfig.FileOptions.VersionNRange;
                                        tempCounter++;
                                    }

                                    // Every iteration resets the report fields, so a failure row
                                    // describes only the version that failed.
                                    foreach (FileVersion currFile in fileVersions)
                                    {
                                        try
                                        {
                                            // Either condition ends the whole history loop rather
                                            // than skipping one version. The current-version block
                                            // below checks both again.
                                            if (!IsSafeToContinue)
                                            {
                                                break;
                                            }
                                            if (isListRuleActive)
                                            {
                                                break;
                                            }

                                            status = 0;
                                            errorMessage = "";
                                            remarks = string.Empty;
                                            comments = "";
                                            statusMessage = "";
                                            sizeText = Strings.NoProcess();
                                            versionLabel = Strings.NoProcess();
                                            defaultApprovalState = Strings.NoProcess();
                                            processStartTime = DateTime.Now;

                                            isExceedMB = false;
                                            isLatestVersion = false;
                                            isException = false;

                                            // When the limit blocks a version, status becomes -10.
                                            // The license message is set only outside the
                                            // IsInNewMLP and IsInPreviewExport modes. The break
                                            // runs the finally first, so one row is written and
                                            // the remaining versions are skipped.
                                            if (!CanExportItem(currVersionCount))
                                            {
                                                if (!SiteSettings.IsInNewMLP() && !SiteSettings.IsInPreviewExport())
                                                {
                                                    statusMessage = Strings.LicenseLimitReached();
                                                }
                                                status = -10;
                                                isException = true;
                                                break;
                                            }

                                            // The decrement happens before filtering, so even
                                            // versions that ShouldExportVersion rejects move the
                                            // counter.
                                            if (ExportConfig.FileOptions.VersionType == VersionType.LastNVersions)
                                            {
                                                tempCounter--;
                                            }

                                            // Only these five version types reach
                                            // ShouldExportVersion. Any other value skips the
                                            // version without uploading it.
                                            if (ExportConfig.FileOptions.VersionType == VersionType.AllMajor || ExportConfig.FileOptions.VersionType == 
                                                VersionType.LastNVersions || ExportConfig.FileOptions.VersionType == VersionType.SpecificVersions || 
                                                ExportConfig.FileOptions.VersionType == VersionType.NewVersions || ExportConfig.FileOptions.VersionType == 
                                                VersionType.LastNDaysVersions)
                                            {
                                                if (ShouldExportVersion(tempCounter, currFile.GetLabel(), currFile.GetCreated()))
                                                {
                                                    versionLabel = currFile.GetLabel().ToString();
                                                    // sizeText and totalExportedSize use the itemSize
                                                    // field as it stands. Nothing in this loop updates
                                                    // it per version.
                                                    sizeText = itemSize.ToString();
                                                    exportedVersionCount++;
                                                    totalExportedSize += itemSize;

                                                    // The field values of this version are applied to
                                                    // the source file's properties before upload. The
                                                    // last argument is false here and true for the
                                                    // current version below.
                                                    ApplyFieldValues(FieldMappingSource, sourceFile.GetProperties(), currFile.GetFieldValues(), false);
                                                    // UploadFile may replace resultRow. A false result
                                                    // does not stop the loop, and only the last upload's
                                                    // result is kept.
                                                    result = UploadFile(destWeb, currFile, ref currentUpload, ref resultRow);
                                                    currVersionCount++;

                                                    // Cleared after any completed upload call, whether
                                                    // it returned true or false.
                                                    isPendingExport = false;
                                                }
                                            }
                                        }
                                        catch (Exception exp)
                                        {
                                            // A failing version is logged and gets its own row in
                                            // the finally, and the loop continues with the next
                                            // version.
                                            isException = true;
                                            ExportLogger.GetInstance().WriteToLog(Strings.LogCategoryError(), Strings.LogVersionExportFailed(), exp.Message);
                                        }
                                        finally
                                        {
                                            if (isException)
                                            {
                                                WriteReportRow();
                                            }
                                        }
                                    }
                                }

                            }

                            // Resetting before the current version keeps history-loop values out
                            // of its row. Resetting isException keeps a history failure from
                            // producing a second row for the file.
                            status = 0;
                            errorMessage = "";
                            remarks = string.Empty;
                            comments = "";
                            statusMessage = "";
                            sizeText = Strings.NoProcess();
                            versionLabel = Strings.NoProcess();
                            defaultApprovalState = Strings.NoProcess();
                            processStartTime = DateTime.Now;

                            isExceedMB = false;
                            isLatestVersion = false;
                            isException = false;


                            // versionLabel is taken from the file's current version before it is
                            // known whether that version will be exported.
                            versionLabel = sourceFile.GetVersion().ToString();
                            // This covers every type handled in the loop plus LatestVersion. -1 is
                            // passed as the counter, marking the current version rather than a
                            // position in the history.
                            if (ExportConfig.FileOptions.VersionType == VersionType.LatestVersion || ExportConfig.FileOptions.VersionType == 
                                VersionType.AllMajor || ExportConfig.FileOptions.VersionType == VersionType.LastNVersions || 
                                ExportConfig.FileOptions.VersionType == VersionType.NewVersions || ExportConfig.FileOptions.VersionType == 
                                VersionType.LastNDaysVersions || ExportConfig.FileOptions.VersionType == VersionType.SpecificVersions)
                            {
                                if (ShouldExportVersion(-1, sourceFile.GetVersion(), sourceFile.GetModified()))
                                {

                                    try
                                    {
                                        // These are the same guards as in the loop, checked
                                        // together. This path adds to totalExportedSize but does
                                        // not change exportedVersionCount or currVersionCount.
                                        if (IsSafeToContinue && !isListRuleActive && CanExportItem(currVersionCount))
                                        {
                                            totalExportedSize += itemSize;
                                            isLatestVersion = true;

                                            ApplyFieldValues(FieldMappingSource, sourceFile.GetProperties(), sourceFile.GetFieldValues(), true);
                                            result = UploadFile(destWeb, sourceFile, ref currentUpload, ref resultRow);

                                            isPendingExport = false;
                                            // pendingSizeMB is cleared only here, after the
                                            // current version's upload call.
                                            pendingSizeMB = 0.0;
                                            // The checkout step runs only after a successful
                                            // upload, and only when the product version is not 1.
                                            if (result && SiteSettings.GetProductVersion() != 1)
                                                CheckAndCheckoutFile(sourceFile);
                                        }
                                        else if (!isLimitReached)
                                        {
                                            // When the list rule is active, only isException is
                                            // set, so the row carries no -10 status or license
                                            // message. Otherwise the limit-reached values are
                                            // recorded.
                                            if (!isListRuleActive)
                                            {
                                                isLimitReached = true;
                                                if (!SiteSettings.IsInNewMLP() && !SiteSettings.IsInPreviewExport())
                                                {
                                                    statusMessage = Strings.LicenseLimitReached();
                                                }
                                                status = -10;
                                            }
                                            isException = true;
                                        }
                                    }
                                    catch (Exception exp)
                                    {
                                        // The failure is logged here. The row is written by the
                                        // outer finally, because isException is set.
                                        isException = true;
                                        ExportLogger.GetInstance().WriteToLog(Strings.LogCategoryError(), Strings.LogLatestVersionExportFailed(), exp.Message);
                                    }
                                }
                            }
                        }
                        catch (Exception exp)
                        {
                            // Failures in the export block get status -7 and StatusFileFailed. The
                            // outer catch below uses StatusFailed for failures before that point.
                            result = false;
                            isException = true;
                            status = -7;
                            errorMessage = exp.Message;
                            statusMessage = Strings.StatusFileFailed();
                            ExportLogger.GetInstance().WriteToLog(Strings.LogCategoryError(), Strings.LogFileExportFailed(), exp.Message);
                        }
                    }
                }
                else
                {
                    result = true;
                }
            }
            catch (Exception exp)
            {
                result = false;
                isException = true;
                status = -7;
                errorMessage = exp.Message;
                statusMessage = Strings.StatusFailed();
                ExportLogger.GetInstance().WriteToLog(Strings.LogCategoryError(), Strings.LogFileExportFailed(), exp.Message);
            }
            finally
            {
                // A file still pending is reported as not copied only while IsSafeToContinue
                // holds. After a stop, no such row is added unless another failure flagged it.
                if (isPendingExport && IsSafeToContinue)
                {
                    isException = true;
                    statusMessage = Strings.StatusNotCopied();
                }

                // Timing and usage are recorded whenever nothing is pending. This includes when
                // versions are excluded or the item was not resolved.
                if (!isPendingExport)
                {
                    RecordFileTiming(sourceFile.GetFullUrl(), processStartTime, itemType, sourceFile.GetVersion().ToString());
                    UsageTracker.Begin();
                    UsageTracker.Track(SiteUrl, ListName, ExportConfig.GetJobType());
                    UsageTracker.Commit();
                }

                // This row reports the file-level outcome. Version-level failures already wrote
                // their own rows inside the loop.
                if (isException)
                {
                    WriteReportRow();
                }

                RefreshProgress();

                // The warning is logged per file whenever the list rule flag is set, whatever the
                // export result.
                if (isListRuleActive)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.LogCategoryWarning(), Strings.LogFileExportFailed(), new object[] { sourceFile.GetFullUrl(), Strings.FileAlreadyExists() });
                }
                // Clears the shared upload field so the next file starts without one.
                if (currentUpload != null)
                {
                    currentUpload = null;
                }
            }

        }


        /// <summary>
        /// Ensures that the sub site of the given source web exists below the destination, creating it when needed
        /// </summary>
        /// <param name="sourceWeb">The source web</param>
        /// <param name="destinationFolder">The destination web</param>
        /// <param name="itemUrl">The key used to look up the site template</param>
        /// <returns>Returns the destination web, or null when it could not be found or created</returns>
        private global::ExportRequest EnsureSiteExists(global::ExportRequest sourceWeb, global::ExportRequest destinationFolder, string itemUrl)
        {
            // webContent is the return value and stays null unless a sub-web is found or created.
            // titleMatcher.Name starts as itemUrl, may be replaced by a mapped target name and
            // then a unique name, and finally selects the site template mapping.
            global::ExportRequest webContent = null;
            bool result = false;
            ListTitleMatcher titleMatcher = new ListTitleMatcher();
            titleMatcher.Name = itemUrl;
            isSiteLookupDone = false;

            try
            {
                try
                {
                    // Looks up the sub-web by the source title. A lookup exception is logged and
                    // treated as not found, which leads to the creation path.
                    webContent = destinationFolder.GetSubWeb(sourceWeb.GetTitle());
                } catch (Exception exp)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.LogCategoryLookup(), Strings.LogSubWebLookupFailed(), exp.Message);
                }

                // An existing sub-web is returned as found, with IsIntermediateWebCreated cleared.
                if (webContent != null)
                {
                    IsIntermediateWebCreated = false;
                }

                if (webContent == null)
                {
                    // Creation is attempted only for an SP2007 destination with a connected
                    // ViewUpdater, or for an SP2010 or later destination. Otherwise null is
                    // returned and no report fields are set.
                    if ((ViewUpdater != null && ViewUpdater.IsConnected && destinationFolder.GetVersion().GetFamily() == SPVersionFamily.SP2007) || 
                    destinationFolder.GetVersion().GetFamily() >= SPVersionFamily.SP2010)
                    {
                        Pelvera.XPlica.Exporting.XPlicaListManagement12.SiteCreationDetails siteCreationDetails = new Pelvera.XPlica.Exporting.XPlicaListManagement12.SiteCreationDetails();
                        string sourceWebName = string.Empty;
                        string targetWebTemplate = string.Empty;
                        // Takes the text after the last separator of the source URL, for example
                        // "team" from a URL ending in "/sites/a/team". If the separator is absent,
                        // LastIndexOf gives -1 and the whole URL is used. If the marker appears in
                        // the result, the title is used instead.
                        sourceWebName = sourceWeb.GetUrl().Substring(sourceWeb.GetUrl().LastIndexOf(Strings.UrlSeparator()) + 1);
                        if (sourceWebName.Contains(Strings.InvalidNameMarker()))
                        {
                            sourceWebName = sourceWeb.GetTitle();
                        }

                        // For sources before SP2013, the source template is read through a new
                        // SharePointListClient stored in GroupResolver. Otherwise it is read from
                        // the web itself, but only when ConnectionSettings reports a family above
                        // SP2010. The template error output is ignored.
                        if (sourceWeb.GetVersion().GetFamily() >= SPVersionFamily.SP2007)
                        {
                            ListUrlMatcher templateMatcher = new ListUrlMatcher();
                            templateMatcher.Owner = titleMatcher;
                            templateMatcher.Template = string.Empty;
                            if (sourceWeb.GetVersion().GetFamily() < SPVersionFamily.SP2013)
                            {
                                GroupResolver = new SharePointListClient(sourceWeb.GetUrl(), sourceWeb.GetDisplayName(), sourceWeb.RequestManager, sourceWeb.GetVersion());
                                if (GroupResolver != null && GroupResolver.IsConnected)
                                {
                                    string templateError = string.Empty;
                                    templateMatcher.Template = GroupResolver.GetWebTemplate(out templateError);
                                }
                            }
                            else if (ConnectionSettings.GetVersion().GetFamily() > SPVersionFamily.SP2010)
                            {
                                templateMatcher.Template = sourceWeb.GetWebTemplate();
                            }

                            // If a template was found, the first web template mapping it matches
                            // replaces the name with that mapping's TargetName.
                            if (templateMatcher.Template != string.Empty && webTemplateMappings != null)
                            {
                                IEnumerable<TemplateMapping> matchedMappings = webTemplateMappings.Cast<TemplateMapping>().Where(templateMatcher.Matches);
                                if (matchedMappings.Any())
                                {
                                    titleMatcher.Name = matchedMappings.First().TargetName;
                                }
                            }
                        }

                        // GetUniqueWebName adjusts the chosen name. An empty result falls back to
                        // defaultSiteName.
                        titleMatcher.Name = GetUniqueWebName(sourceWeb.GetUrl(), titleMatcher.Name);
                        if (titleMatcher.Name == string.Empty)
                        {
                            titleMatcher.Name = defaultSiteName;
                        }

                        // A site template mapping matched by name takes priority. Without one, the
                        // source web's own template is used when it can be read, and otherwise the
                        // failure branches set the report fields.
                        IEnumerable<TemplateMapping> siteMappings = siteTemplateMappings.Cast<TemplateMapping>().Where(titleMatcher.Matches);
                        if (siteMappings.Any())
                        {
                            targetWebTemplate = siteMappings.First().TemplateName;
                            result = true;
                        }
                        else if (sourceWeb.GetVersion().GetFamily() >= SPVersionFamily.SP2007)
                        {
                            if (sourceWeb.GetVersion().GetFamily() < SPVersionFamily.SP2013)
                            {
                                GroupResolver = new SharePointListClient(sourceWeb.GetUrl(), sourceWeb.GetDisplayName(), sourceWeb.RequestManager, sourceWeb.GetVersion());
                                if (GroupResolver != null && GroupResolver.IsConnected)
                                {
                                    string templateError = string.Empty;
                                    targetWebTemplate = GroupResolver.GetWebTemplate(out templateError);
                                    result = true;
                                }
                                else
                                {
                                    // When the client cannot connect, status becomes -1 and
                                    // errorMessage is chosen by source version and by whether the
                                    // operation mode is copy. result stays false, so no site is
                                    // created, and no row is written here.
                                    status = -1;
                                    sourceSiteUrl = sourceWeb.GetUrl();
                                    sourceUrl = sourceWeb.GetUrl();
                                    sourceItemPath = "";
                                    versionLabel = Strings.NoProcess();
                                    targetUrl = "";
                                    targetTitle = "";
                                    defaultApprovalState = Strings.NoProcess();
                                    targetParentUrl = destinationFolder.GetUrl();
                                    statusMessage = Strings.StatusSiteNotCreated();
                                    if (sourceWeb.GetVersion().GetFamily() == SPVersionFamily.SP2007)
                                    {
                                        if (ExportConfig.GetOperationMode() == Strings.ModeCopy())
                                        {
                                            errorMessage = Strings.TemplateError2007Copy();
                                        }
                                        else
                                        {
                                            errorMessage = Strings.TemplateError2007();
                                        }
                                    }
                                    else if (ExportConfig.GetOperationMode() == Strings.ModeCopy())
                                    {
                                        errorMessage = Strings.TemplateErrorCopy();
                                    }
                                    else
                                    {
                                        errorMessage = Strings.TemplateError();
                                    }
                                }
                            }
                            else
                            {
                                targetWebTemplate = sourceWeb.GetWebTemplate();
                                result = true;
                            }
                        }
                        else if (sourceWeb.GetVersion().GetFamily() == SPVersionFamily.SP2003 && !result)
                        {
                            // For SP2003 sources without a mapping, no template can be read. The
                            // error text is chosen by whether the mode is copy, and no site is
                            // created.
                            status = -1;
                            sourceUrl = sourceWeb.GetParentWeb().GetUrl();
                            sourceItemPath = "";
                            versionLabel = Strings.NoProcess();
                            targetUrl = "";
                            targetTitle = "";
                            defaultApprovalState = Strings.NoProcess();
                            targetParentUrl = destinationFolder.GetUrl();
                            statusMessage = Strings.StatusSiteNotCreated();
                            if (ExportConfig.GetOperationMode() == Strings.ModeCopy())
                            {
                                errorMessage = Strings.TemplateError2003Copy();
                            }
                            else
                            {
                                errorMessage = Strings.TemplateError2003();
                            }
                        }

                        if (result)
                        {
                            // siteCreationDetails is always filled. Its Template is passed to
                            // CreateSubWeb, and the whole object is passed to CreateWeb.
                            siteCreationDetails.SiteUrl = sourceWebName;
                            siteCreationDetails.Language = sourceWeb.GetLanguage();
                            siteCreationDetails.SiteDescription = sourceWeb.GetDescription();
                            siteCreationDetails.SiteName = sourceWeb.GetTitle();
                            siteCreationDetails.Template = targetWebTemplate;
                            siteCreationDetails.QuickLaunchEnabled = false;
                            siteCreationDetails.UniquePermissions = sourceWeb.HasUniquePermissions();
                            string errMsg = string.Empty;
                            string webUrl = string.Empty;

                            // Destinations above SP2007 create the sub-web through the destination
                            // web. SP2007 destinations create it through ViewUpdater, keyed by the
                            // destination label.
                            if (destinationFolder.GetVersion().GetFamily() > SPVersionFamily.SP2007)
                            {
                                webUrl = destinationFolder.CreateSubWeb(sourceWeb.GetTitle(), sourceWeb.GetDescription(), siteCreationDetails.Template, 
                                    sourceWebName, sourceWeb.GetLanguage(), sourceWeb.HasUniquePermissions(), ref errMsg);
                            }
                            else
                            {
                                webUrl = ViewUpdater.CreateWeb(destinationFolder.GetLabel().ToString(), siteCreationDetails, out errMsg);
                            }

                            if (!string.IsNullOrEmpty(errMsg))
                            {
                                ViewUpdater = new SharePointListClient(webUrl, destinationFolder.GetDisplayName(), ClientContextFactory2, destinationFolder.GetVersion());
                            }

                            // An empty errMsg means success. ConnectToSite opens the new web and
                            // also replaces ViewUpdater. The URL is added to createdWebUrls once,
                            // and a status 1 row is written.
                            if (errMsg == string.Empty)
                            {
                                srcUrl = webUrl;
                                webContent = ConnectToSite(srcUrl, ClientContextFactory2);
                                IsIntermediateWebCreated = true;
                                if (!createdWebUrls.Contains(webContent.GetUrl()))
                                {
                                    createdWebUrls.Add(webContent.GetUrl());
                                }
                                status = 1;
                                sourceSiteUrl = sourceWeb.GetUrl();
                                sourceUrl = sourceWeb.GetUrl();
                                sourceItemPath = "";
                                versionLabel = Strings.NoProcess();
                                targetParentUrl = destinationFolder.GetUrl();
                                targetUrl = webContent.GetUrl();
                                targetTitle = "";
                                defaultApprovalState = Strings.NoProcess();
                                statusMessage = Strings.StatusSiteCreated();
                                WriteReportRow();
                            }
                            else
                            {
                                // On failure, the creation error text becomes errorMessage with
                                // status -1. No row is written here, and webContent stays null.
                                status = -1;
                                sourceItemPath = "";
                                sourceUrl = sourceWeb.GetUrl();
                                versionLabel = Strings.NoProcess();
                                targetUrl = "";
                                targetParentUrl = destinationFolder.GetUrl();
                                targetTitle = "";
                                defaultApprovalState = Strings.NoProcess();
                                statusMessage = Strings.StatusSiteNotCreated();
                                errorMessage = errMsg;
                            }
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                // Any exception in lookup or creation is logged with the message and both URLs.
                // webContent is returned as it stood.
                ExportLogger.GetInstance().WriteToLog(Strings.LogCategorySite(), Strings.LogSiteCreationFailed(), new object[] { exp.Message, destinationFolder.GetUrl(), sourceWeb.GetUrl() });
            }
            return webContent;
        }

        /// <summary>
        /// Opens the web at webPath through the given provider, applies the fill-in append setting
        /// and points ViewUpdater at it. It returns the open web, or null after storing the failure
        /// text in errorMessage.
        /// </summary>
        private global::ExportRequest ConnectToSite(string webPath, ContextProvider destinationService)
        {
            global::ExportRequest result = null;

            string warningMsg = "";
            // Trailing '/' and '\' characters are removed, so a path ending in "/site/" is opened
            // as "/site".
            webPath = webPath.TrimEnd(new char[] { '/', '\\' });

            try
            {
                result = destinationService.OpenWeb(webPath, ref warningMsg, null);
                result.SetFillInAppendType(ExportConfig.Metadata.FillInFieldAppendType);
                ViewUpdater = new SharePointListClient(result.GetUrl(), result.GetDisplayName(), destinationService, result.GetVersion());
                global::ExportRequest connectedWeb = result;
                // The web is moved to a local and result is cleared, so the finally does not
                // dispose the web being returned. If a step after OpenWeb throws, result is still
                // set and the finally disposes it.
                result = null;
                return connectedWeb;
            }
            catch (ServerConnectionException Ex)
            {
                // Only the inner exception is inspected, and nothing is logged in this branch. The
                // exact type comparison sends subclasses of SoapException to the plain inner
                // message. With no inner exception, errorMessage keeps its previous value.
                System.Web.Services.Protocols.SoapException exp = null;
                if (Ex.InnerException != null)
                {
                    if (typeof(System.Web.Services.Protocols.SoapException).Equals(Ex.InnerException.GetType()))
                    {
                        exp = (System.Web.Services.Protocols.SoapException)Ex.InnerException;
                        errorMessage = exp.Detail.InnerText;
                        if (string.IsNullOrEmpty(errorMessage))
                        {
                            errorMessage = Ex.InnerException.Message;
                        }
                    }
                    else
                    {
                        errorMessage = Ex.InnerException.Message;
                    }

                    exp = null;
                }

            }
            catch (System.Web.Services.Protocols.SoapException exp)
            {
                // A SOAP fault's Detail text is preferred when present, otherwise its message is
                // used. Both are logged with the path.
                errorMessage = exp.Detail != null ? exp.Detail.InnerText : exp.Message;
                ExportLogger.GetInstance().WriteToLog(Strings.LogCategoryConnection(), Strings.LogSoapConnectFailed(), new object[] { webPath, errorMessage, exp.Message });
            }
            catch (Exception exp)
            {
                errorMessage = exp.Message;
                ExportLogger.GetInstance().WriteToLog(Strings.LogCategoryConnection(), Strings.LogConnectFailed(), new object[] { webPath, exp.Message });
            }
            finally
            {
                if (result != null)
                {
                    result.Dispose();
                    result = null;
                }
            }
            // Reached only after a caught failure. Callers get null and read the cause from
            // errorMessage.
            return null;
        }

        /// <summary>
        /// Finds the child of destinationFolder named like sourceWeb. A lookup failure is logged,
        /// and null is returned.
        /// </summary>
        private RemoteRenamedItem ResolveSubWeb(RemoteRenamedItem sourceWeb, RemoteRenamedItem destinationFolder)
        {
            RemoteRenamedItem result = null;
            try
            {
                result = destinationFolder.FindChild(sourceWeb.GetName());
            }
            catch (Exception exp)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.LogCategoryLookup(), Strings.LogRenamedItemLookupFailed(), exp.Message);
            }
            return result;

        }

        /// <summary>
        /// Decides whether the list should be migrated, looks up the destination list by title into
        /// the shared SiteSettings field, and creates the list when it is missing and migration is
        /// allowed. The returned value is SiteSettings, which may be null.
        /// </summary>
        private DocumentSetRef ResolveDestinationList(global::ExportRequest destWeb, DocumentSetRef destList, out bool isListCreated)
        {
            bool result = false;
            isListCreated = false;

            try
            {
                // isListCreated reports the migrate decision from ShouldMigrateListItem. It is set
                // before the list is looked up or created. If that call throws, both stay false
                // and no list is created.
                isListProcessed = false;
                result = ShouldMigrateListItem(destList);
                isListCreated = result;
                if (!result)
                {
                    statusMessage = Strings.StatusListNotMigrated();
                }
                // A lookup failure is logged. SiteSettings then keeps whatever value it held
                // before this call.
                SiteSettings = destWeb.GetList(destList.GetTitle());
            }
            catch (Exception exp)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.LogCategoryLookup(), Strings.LogListLookupFailed(), exp.Message);
            }

            bool isCreateNewlib = false;
            // A new list is created when ItemLookup's family is above SP2007, or when ViewUpdater
            // is connected and the destination SharePoint type is known. In both cases no list may
            // have been found and migration must be allowed.
            isCreateNewlib = ItemLookup.GetVersion().GetFamily() > SPVersionFamily.SP2007 && SiteSettings == null && result;
            if (isCreateNewlib || (SiteSettings == null && result != false && ViewUpdater != null && ViewUpdater.IsConnected && destWeb.RequestManager.GetSharePointType() != SharePointType.Unknown))
            {
                SiteSettings = CreateList(destWeb, FieldMappingSource);
            }

            return SiteSettings;
        }
    }
}
