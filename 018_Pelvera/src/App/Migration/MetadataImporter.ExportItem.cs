/*
 * Exports one source item into a target list and records the outcome in shared fields of the
 * MetadataImporter partial class instead of in return values. ApplyRowMetadata fills fields the
 * export methods read later: the first matching metadata row, the metadata text in
 * currentListTitle, approval details and the hasMetadataLog flag. ExportItem and
 * ExportItemWithResult pass the item through two gates, hand the write to WriteFileToTarget or
 * WriteItemWithoutVersion, and in their finally blocks fold metadata, rule texts and approval
 * notes into strBaseErrMsg or warningLog before calling the notification callbacks. Outcomes
 * travel through exportStatus, result, strBaseErrMsg, epFileUrl and counters such as
 * itemsProcessed and itemSuccess. FinalizeItem commits a DocumentFile, wrapping the commit in
 * create, check-in or upload steps when the site requires check-out.
 */
namespace App.Migration
{
    #region Imports
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Text;

    using ExportItems;
    #endregion
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region ExportItem
        /// <summary>
        /// Exports a file item through WriteFileToTarget and writes the outcome into shared fields.
        /// The caller reads it afterwards from exportStatus (1 success, -10 cancelled, -7
        /// exception, 20 not processed), result, strBaseErrMsg and warningLog. targetItem is passed
        /// by ref, so the caller keeps the instance this method worked on.
        /// </summary>
        private void ExportItem(FileItem sourceItem, string itemUrl, double itemCount, bool itemExists, bool overwriteExisting, ref FileItem targetItem)
        {
            bool bolExpStatus = false;
            string strCMessage = string.Empty;
            IEnumerable<VersionMapping> vItems;
            // Both predicates start as null and are created only when their branch runs. Each
            // branch builds its own predicate, so at most one of them is ever created per call.
            Func<VersionMapping, bool> migratedFilter = null;
            Func<VersionMapping, bool> newFilter = null;
            FilterContext filter = new FilterContext();
            // SourceUrl starts empty so the filter has a defined value even if the write throws
            // before SourceUrl is filled in.
            filter.SourceUrl = string.Empty;

            // First gate: the three-argument ExportItem overload. When it returns false, nothing
            // is written, the finally bookkeeping below does not run, and the else branch at the
            // end sets the stop flags instead.
            if (ExportItem(targetItem, itemUrl, itemCount))
            {
                // Second gate: HandleExistingItem decides whether this item goes on. When it
                // returns false, the method returns with no status change and no counters updated.
                if (HandleExistingItem(targetItem, itemCount))
                {
                    try
                    {
                        if (isWebRuleActive)
                        {
                            // With ShouldAbortOnWarnings set, the item is marked cancelled before
                            // any write. The outer finally still runs, so itemsProcessed grows and
                            // the notifications fire.
                            if (ShouldAbortOnWarnings)
                            {
                                exportStatus = -10;
                                result = Strings.ResultCancelled();
                            }
                            else
                            {
                                try
                                {
                                    targetItem.SetAction(Strings.ActionExport());
                                    targetItem.ResetStatus();

                                    // The write fills defaultApprovalState and userExportDetails
                                    // through out parameters. On failure WriteFileToTarget has
                                    // already set exportStatus to -800 and result to failed, and
                                    // neither branch below runs.
                                    bolExpStatus = WriteFileToTarget(targetItem, sourceItem, itemUrl, itemExists, false, out defaultApprovalState, out userExportDetails, out strCMessage);
                                    // Filled in after the write, so the FilterContext holds the
                                    // target's source URL before either version predicate is built
                                    // below.
                                    filter.SourceUrl = targetItem.GetSourceUrl();
                                    targetItem.ResetStatus();

                                    // In overwrite mode the message is cleared and the counters
                                    // grow, but exportStatus and result are left as the write set
                                    // them.
                                    if (bolExpStatus && ExportConfig.ItemOptions.Option == Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.Overwrite)
                                    {
                                        strBaseErrMsg = "";
                                        targetFolderUrl = targetItem.GetParentFolder().GetUrl();
                                        itemsRead += itemSize;
                                        itemSuccess++;

                                        try
                                        {
                                            // Version roll-up runs only when the source template
                                            // id equals this value. Matching mappings in
                                            // versionMappings are flagged IsMigrated so that later
                                            // passes can tell they are done.
                                            if (FieldMappingSource.GetTemplateId() == 1100)
                                            {
                                                IEnumerable<VersionMapping> vStatus = versionMappings.Cast<VersionMapping>();
                                                if (migratedFilter == null) migratedFilter = new Func<VersionMapping, bool>(filter.IsMigratedVersion);
                                                vItems = vStatus.Where(migratedFilter);
                                                // The Count() call runs the Where filter once, and
                                                // the foreach then runs it a second time. The
                                                // predicate is evaluated twice per mapping.
                                                if (vItems != null && vItems.Count() > 0)
                                                {
                                                    foreach (VersionMapping objItem in vItems)
                                                    {
                                                        objItem.IsMigrated = true;
                                                    }
                                                }
                                            }
                                        }
                                        catch (Exception rollUpEx)
                                        {
                                            Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceExport(), Strings.LogRollupOverwrite(), rollUpEx.Message);
                                        }
                                    }
                                    else if (bolExpStatus)
                                    {
                                        strBaseErrMsg = "";
                                        // Picks one of four result texts from two inputs. The
                                        // site's versioning setting chooses between the versioned
                                        // and unversioned pair. overwriteExisting then chooses
                                        // between the texts for an existing item and a new one.
                                        if (SiteSettings.IsVersioningEnabled())
                                        {
                                            if (overwriteExisting)
                                            {
                                                result = Strings.ResultExistingVersioned();
                                            }
                                            else
                                            {
                                                result = Strings.ResultNewVersioned();
                                            }
                                        }
                                        else
                                        {
                                            if (overwriteExisting)
                                            {
                                                result = Strings.ResultExported();
                                            }
                                            else
                                            {
                                                result = Strings.ResultExportedNew();
                                            }
                                        }

                                        strSrcFile = targetItem.GetSourceUrl();
                                        targetFolderUrl = targetItem.GetParentFolder().GetUrl();
                                        exportStatus = 1;
                                        itemsRead += itemSize;

                                        itemSuccess++;

                                        try
                                        {
                                            // Same roll-up as the overwrite branch, but it selects
                                            // mappings with filter.IsNewVersion instead of
                                            // IsMigratedVersion.
                                            if (FieldMappingSource.GetTemplateId() == 1100)
                                            {
                                                IEnumerable<VersionMapping> vStatus = versionMappings.Cast<VersionMapping>();
                                                if (newFilter == null) newFilter = new Func<VersionMapping, bool>(filter.IsNewVersion);
                                                vItems = vStatus.Where(newFilter);
                                                if (vItems != null && vItems.Count() > 0)
                                                {
                                                    foreach (VersionMapping objItem in vItems)
                                                    {
                                                        objItem.IsMigrated = true;
                                                    }
                                                }
                                            }
                                        }
                                        catch (Exception rollUpEx)
                                        {
                                            Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceExport(), Strings.LogRollupNew(), rollUpEx.Message);
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    bolExpStatus = false;
                                    exportStatus = -7;
                                    strBaseErrMsg = ex.Message;
                                    result = Strings.ResultError();
                                    Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceItem(), Strings.LogExportItemFailed(), ex.Message);
                                }
                                finally
                                {
                                    // Runs whether or not the write threw, so strSrcFile and
                                    // defaultApprovalState always reflect the target's final
                                    // state. The outer catch handles a throw here.
                                    strSrcFile = ResolveSourceUrl(targetItem);
                                    defaultApprovalState = targetItem.GetInfo().ToString();
                                }
                            }
                        }
                        else
                        {
                            // When isWebRuleActive is false, the item is counted as skipped with
                            // status 20 and no write is tried.
                            bolExpStatus = false;
                            exportStatus = 20;
                            result = Strings.ResultNotProcessed();
                            skippedCount++;
                        }
                    }
                    catch (Exception ex)
                    {
                        bolExpStatus = false;
                        exportStatus = -7;
                        strBaseErrMsg = ex.Message;
                        result = Strings.ResultError();
                        Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceItem(), Strings.LogExportFailed(), ex.Message);
                    }
                    finally
                    {
                        // This finally runs for every item that passed both gates: cancelled,
                        // skipped, failed or exported. itemsProcessed therefore grows by itemCount
                        // for each of them.
                        itemsProcessed += itemCount;
                        epFileUrl = targetItem.GetUrl();

                        if (hasMetadataLog)
                        {
                            // The metadata header is written once per run, on the first item that
                            // has a matched row. metadataHeaderWritten is never cleared in this
                            // method.
                            if (!metadataHeaderWritten && isListItemActive)
                            {
                                metadataHeaderWritten = true;
                                WriteMetadataHeader();
                            }
                            // Every append below follows the same pattern. A separator is added
                            // only when the message is non-empty and does not already end with
                            // Separator(). For example, an empty strBaseErrMsg plus text T gives
                            // T, and X plus T gives X, separator, T.
                            if (strBaseErrMsg != string.Empty && !strBaseErrMsg.EndsWith(Strings.Separator()))
                            {
                                strBaseErrMsg += Strings.SeparatorSpaced();
                            }
                            // The metadata text that ApplyRowMetadata built in currentListTitle is
                            // always added to strBaseErrMsg when hasMetadataLog is set, even on
                            // success.
                            strBaseErrMsg += Strings.MetadataLabel() + currentListTitle;
                            WriteMetadataRow(matchedRow, currentListTitle);
                        }

                        // Each rule text goes to one of two places, chosen by its mode flag. When
                        // the flag is set, the text is added to strBaseErrMsg, which is the item's
                        // message and drives the warnings suffix. Otherwise it goes to warningLog.
                        // The same routing repeats below for sourceLabel, draftRuleText,
                        // approvalComment and currentWebUrl.
                        if (!string.IsNullOrEmpty(rawRuleText))
                        {
                            if (isCacheLoaded)
                            {
                                if (strBaseErrMsg != string.Empty && !strBaseErrMsg.EndsWith(Strings.Separator()))
                                {
                                    strBaseErrMsg += Strings.Separator();
                                }
                                strBaseErrMsg += rawRuleText;
                            }
                            else
                            {
                                if (warningLog != string.Empty && !warningLog.EndsWith(Strings.Separator()))
                                {
                                    warningLog += Strings.Separator();
                                }
                                warningLog += rawRuleText;
                            }
                        }

                        if (!string.IsNullOrEmpty(sourceLabel))
                        {
                            if (isLegacyMode)
                            {
                                if (strBaseErrMsg != string.Empty && !strBaseErrMsg.EndsWith(Strings.Separator()))
                                {
                                    strBaseErrMsg += Strings.Separator();
                                }
                                strBaseErrMsg += sourceLabel;
                            }
                            else
                            {
                                if (warningLog != string.Empty && !warningLog.EndsWith(Strings.Separator()))
                                {
                                    warningLog += Strings.Separator();
                                }
                                warningLog += sourceLabel;
                            }
                        }

                        if (!string.IsNullOrEmpty(draftRuleText))
                        {
                            if (isDraftMode)
                            {
                                if (strBaseErrMsg != string.Empty && !strBaseErrMsg.EndsWith(Strings.Separator()))
                                {
                                    strBaseErrMsg += Strings.Separator();
                                }
                                strBaseErrMsg += draftRuleText;
                            }
                            else
                            {
                                if (warningLog != string.Empty && !warningLog.EndsWith(Strings.Separator()))
                                {
                                    warningLog += Strings.Separator();
                                }
                                warningLog += draftRuleText;
                            }
                        }

                        if (!string.IsNullOrEmpty(approvalComment))
                        {
                            if (isPublishMode)
                            {
                                if (strBaseErrMsg != string.Empty && !strBaseErrMsg.EndsWith(Strings.Separator()))
                                {
                                    strBaseErrMsg += Strings.Separator();
                                }
                                strBaseErrMsg += approvalComment;
                            }
                            else
                            {
                                if (warningLog != string.Empty && !warningLog.EndsWith(Strings.Separator()))
                                {
                                    warningLog += Strings.Separator();
                                }
                                warningLog += approvalComment;
                            }
                        }

                        if (!string.IsNullOrEmpty(currentWebUrl))
                        {
                            if (isExtraRuleActive)
                            {
                                // This branch checks for Separator() but adds SeparatorSpaced(),
                                // as the metadata append above does.
                                if (strBaseErrMsg != string.Empty && !strBaseErrMsg.EndsWith(Strings.Separator()))
                                {
                                    strBaseErrMsg += Strings.SeparatorSpaced();
                                }
                                strBaseErrMsg += currentWebUrl;
                            }
                            else
                            {
                                if (warningLog != string.Empty && !warningLog.EndsWith(Strings.Separator()))
                                {
                                    warningLog += Strings.Separator();
                                }
                                warningLog += currentWebUrl;
                            }
                        }

                        // AppendMessage joins the approval detail onto the message. approvalDetail
                        // is compared with "" and not null, so a null value would also reach the
                        // append.
                        if (approvalDetail != "")
                        {
                            strBaseErrMsg = AppendMessage(strBaseErrMsg, Strings.ApprovalLabel() + approvalDetail);
                        }

                        // Any positive status counts here, so an item skipped with status 20 also
                        // gets the warnings suffix when strBaseErrMsg has visible text. An empty
                        // or whitespace-only message adds nothing.
                        if (exportStatus > 0 && strBaseErrMsg.Trim() != string.Empty)
                        {
                            result += Strings.WithWarnings();
                        }

                        // The callbacks run last, after result and strBaseErrMsg are final for
                        // this item.
                        notificationMetod();
                        notificationValidation();
                    }
                }
            }
            else
            {
                // The first gate refused the item. Both flags are set, and the caller can stop
                // processing the remaining items.
                isListRuleActive = true;
                skipRemaining = true;
            }
        }
        #endregion

        #region ExportItemWithResult
        /// <summary>
        /// Exports an item through WriteItemWithoutVersion and records the outcome in the same
        /// shared fields as ExportItem. The differences: skips get status 2 with ResultSkipped, and
        /// on a new write with applyItemValues the target folder is resolved into the ref parameter
        /// targetFolder.
        /// </summary>
        private void ExportItemWithResult(FileItem sourceItem, string itemUrl, ExportItem parentFolder, double itemCount, bool itemExists, ref FileItem targetItem, ref ExportItem targetFolder)
        {
            bool bolExpStatus = false;

            if (ExportItem(targetItem, itemUrl, itemCount))
            {
                if (HandleExistingItem(targetItem, itemCount))
                {
                    try
                    {
                        if (isWebRuleActive)
                        {
                            if (ShouldAbortOnWarnings)
                            {
                                exportStatus = -10;
                                result = Strings.ResultCancelled();
                            }
                            else
                            {
                                try
                                {
                                    // WriteItemWithoutVersion sets result to exported, or sets
                                    // -800 and failed. Both branches below then replace result
                                    // with a more specific text.
                                    bolExpStatus = WriteItemWithoutVersion(targetItem, sourceItem, itemUrl, itemExists, out defaultApprovalState, out userExportDetails);

                                    if (bolExpStatus && ExportConfig.ItemOptions.Option == Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.Overwrite)
                                    {
                                        strBaseErrMsg = "";
                                        result = Strings.ResultOverwritten();
                                        epFileUrl = targetItem.GetUrl();
                                        targetFolderUrl = targetItem.GetParentFolder().GetUrl();
                                        exportStatus = 1;
                                        itemsRead += itemSize;
                                        itemSuccess++;
                                    }
                                    else if (bolExpStatus)
                                    {
                                        strBaseErrMsg = "";
                                        if (applyItemValues)
                                        {
                                            // The folder path is built from the parent's relative
                                            // URL, a path separator and itemFullPath, and returned
                                            // to the caller through the ref parameter.
                                            targetFolder = SiteSettings.GetFolder(parentFolder.GetRelativeUrl() + Strings.PathSeparator() + itemFullPath);
                                        }
                                        result = Strings.ResultExistingVersioned();
                                        epFileUrl = targetItem.GetUrl();
                                        targetFolderUrl = targetItem.GetParentFolder().GetUrl();
                                        exportStatus = 1;
                                        itemsRead += itemSize;
                                        itemSuccess++;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    bolExpStatus = false;
                                    exportStatus = -7;
                                    strBaseErrMsg = ex.Message;
                                    result = Strings.ResultError();
                                    Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceItem(), Strings.LogExportItemFailed(), ex.Message);
                                }
                                finally
                                {
                                    // Resets the target's status before reading its info, so
                                    // defaultApprovalState comes from the item after the reset,
                                    // whether the write succeeded or threw.
                                    targetItem.ResetStatus();
                                    defaultApprovalState = targetItem.GetInfo().ToString();
                                }
                            }
                        }
                        else
                        {
                            // Unlike ExportItem, which uses status 20 and ResultNotProcessed here,
                            // this path records status 2 and ResultSkipped.
                            bolExpStatus = false;
                            exportStatus = 2;
                            result = Strings.ResultSkipped();
                            skippedCount++;
                        }
                    }
                    catch (Exception ex)
                    {
                        bolExpStatus = false;
                        exportStatus = -7;
                        strBaseErrMsg = ex.Message;
                        result = Strings.ResultError();
                        Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceItem(), Strings.LogExportFailed(), ex.Message);
                    }
                    finally
                    {
                        itemsProcessed += itemCount;
                        epFileUrl = targetItem.GetUrl();

                        if (hasMetadataLog)
                        {
                            if (!metadataHeaderWritten && isListItemActive)
                            {
                                metadataHeaderWritten = true;
                                WriteMetadataHeader();
                            }
                            if (strBaseErrMsg != string.Empty && !strBaseErrMsg.EndsWith(Strings.Separator()))
                            {
                                strBaseErrMsg += Strings.SeparatorSpaced();
                            }
                            strBaseErrMsg += Strings.MetadataLabel() + currentListTitle;
                            WriteMetadataRow(matchedRow, currentListTitle);
                        }

                        // Only isExtraRuleActive is checked, so the web label is added even when
                        // currentWebUrl is empty. There is no warningLog routing in this method.
                        if (isExtraRuleActive)
                        {
                            if (strBaseErrMsg != string.Empty && !strBaseErrMsg.EndsWith(Strings.Separator()))
                            {
                                strBaseErrMsg += Strings.SeparatorSpaced();
                            }
                            strBaseErrMsg += Strings.WebLabel() + currentWebUrl;
                        }

                        if (approvalDetail != "")
                        {
                            strBaseErrMsg = AppendMessage(strBaseErrMsg, Strings.ApprovalLabel() + approvalDetail);
                        }

                        if (exportStatus > 0 && strBaseErrMsg.Trim() != string.Empty)
                        {
                            result += Strings.WithWarnings();
                        }

                        notificationMetod();
                        notificationValidation();
                    }
                }
            }
            else
            {
                // Only isListRuleActive is set. skipRemaining is left as it was, unlike in
                // ExportItem.
                isListRuleActive = true;
            }
        }
        #endregion

        #region ApplyRowMetadata
        /// <summary>
        /// Prepares per-item metadata state before an export. It chooses the metadata row, builds
        /// metadata and column texts into currentListTitle, loads dates, users and the row key, and
        /// settles the approval fields. hasMetadataLog only ever goes from false to true here,
        /// never back.
        /// </summary>
        private void ApplyRowMetadata(FileItem item, string itemUrl)
        {
            // Cleared first, so an item with no matching row or no key column ends with an empty
            // key rather than the previous item's key.
            rowKeyValue = "";
            DataRow[] rows = FindMatchingRows(itemUrl);

            // An existing target is prepared for overwrite when preserveExisting is off and either
            // the file option or the checked-out-user option is set to overwrite.
            if (item.Exists() && !preserveExisting)
            {
                if (ExportConfig.FileOptions.Option == Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.Overwrite || ExportConfig.FileOptions.UserCheckedOutAction == Pelvera.XPlica.Exporting.Model.FileOptions.CheckedOutUserOptions.Overwrite)
                {
                    item.PrepareOverwrite();
                }
            }

            // Only the first matching row is used when several rows match the URL. With no match
            // and a null metadataTable, isListItemActive and matchedRow keep their previous
            // values.
            if (rows != null && rows.Length != 0)
            {
                isListItemActive = true;
                matchedRow = rows[0];
            }
            else if (metadataTable != null)
            {
                isListItemActive = false;
            }

            PrepareItem(item);

            if (isListItemActive && matchedRow != null)
            {
                // The FileItem overload of BuildMetadataText is used. It also resets
                // hasFieldValues and reports through isFolderRuleActive whether any field produced
                // a value.
                currentListTitle = BuildMetadataText(item, matchedRow, out isFolderRuleActive);
                hasMetadataLog = hasMetadataLog || currentListTitle != string.Empty;
            }

            // Column and lookup-column texts are appended after the row text. Each call can raise
            // isFolderRuleActive through the ref parameter but never clears it.
            currentListTitle = AppendMessage(currentListTitle, ExportColumns(item, ref isFolderRuleActive));
            hasMetadataLog = hasMetadataLog || currentListTitle != string.Empty;

            currentListTitle = AppendMessage(currentListTitle, ExportLookupColumns(item, ref isFolderRuleActive));
            hasMetadataLog = hasMetadataLog || currentListTitle != string.Empty;

            if (rows != null && rows.Length != 0 && !string.IsNullOrEmpty(keyColumnName))
            {
                // A DBNull key cell becomes an empty string instead of DBNull's text.
                rowKeyValue = DBNull.Value.Equals(matchedRow[keyColumnName]) ? "" : matchedRow[keyColumnName].ToString();
            }

            ImportFileDates(item);
            ImportFileUsers();

            // The approval detail built from the item is used first. The template's approval
            // setting is consulted only when that detail comes back empty and a template exists.
            approvalDetail = BuildApprovalStatusSuffix(true);

            if (ColumnMappingTemplate != null)
            {
                LoadTemplateSettings();
            }

            if (approvalDetail == "" && ColumnMappingTemplate != null)
            {
                string approvalKey = "";
                switch (ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus)
                {
                    // Pending clears the detail and author and sets the Pending status directly.
                    // ApplyApprovalStatus is not called in this case.
                    case Pelvera.XPlica.ContentApprovalStatusOptions.Pending:
                        approvalDetail = "";
                        approvalStatus = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType.Pending;
                        approvalAuthor = "";
                        break;
                    case Pelvera.XPlica.ContentApprovalStatusOptions.SameAsSource:
                        // SameAsSource rebuilds the detail from itemDescription. It then maps the
                        // current approvalStatus to a key through the list's status map and
                        // applies that key.
                        approvalDetail = BuildApprovalDetail(itemDescription, false, item.GetList().GetApprovalStatusMap());
                        approvalKey = GetApprovalStatusKey(approvalStatus, item.GetList().GetApprovalStatusMap());
                        ApplyApprovalStatus(approvalKey);
                        break;
                    default:
                        approvalDetail = "";
                        // Any other option is cast straight to the approval enum. This relies on
                        // the two enums having matching underlying values.
                        approvalStatus = (Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType)ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus;
                        approvalKey = GetApprovalStatusKey(approvalStatus, item.GetList().GetApprovalStatusMap());
                        ApplyApprovalStatus(approvalKey);
                        break;
                }
            }

            // Turning on any of the five rule modes forces hasMetadataLog. The metadata header and
            // row are then written even when the item has no metadata text of its own.
            hasMetadataLog = hasMetadataLog || isCacheLoaded || isDraftMode || isLegacyMode || isPublishMode || isExtraRuleActive;
        }
        #endregion

        #region FinalizeItem
        /// <summary>
        /// Commits a DocumentFile and reports success. When the site requires check-out and the
        /// document is not locked, a create step runs first. After the commit, a successful item
        /// runs the check-in step and a failed one runs the upload step, each only if the create
        /// step started.
        /// </summary>
        private bool FinalizeItem(DocumentFile document, out string statusInfo, out string warnings)
        {
            bool bolStatus = true;
            string errorMessage = string.Empty;
            bool stepsStarted = false;
            statusInfo = Strings.DefaultStatus();
            warnings = Strings.DefaultStatus();

            try
            {
                try
                {
                    // A failure in this pre-commit step is logged and swallowed, and the commit is
                    // still tried. stepsStarted stays false, so neither follow-up step runs.
                    if (SiteSettings.RequiresCheckOut())
                    {
                        document.ResetStatus();
                        if (!document.IsLocked())
                        {
                            stepsStarted = RunCreateStep(document);
                        }
                    }
                }
                catch (Exception ex)
                {
                    Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceExport(), Strings.LogStepFormat(), Strings.StepCreate(), ex.Message);
                }

                // Commit can fail by returning false without throwing. In that case errorMessage
                // stays empty and strBaseErrMsg is cleared to empty below.
                bolStatus = document.Commit();
                statusInfo = document.GetInfo().ToString();
                warnings = document.GetWarnings().ToString();
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceExport(), Strings.LogFinalizeFailed(), ex.Message);
                bolStatus = false;
            }
            finally
            {
                // The follow-up step is chosen by the commit result: upload on failure, check-in
                // on success. Each step's own exception is logged and does not change bolStatus.
                if (!bolStatus)
                {
                    try
                    {
                        if (stepsStarted)
                        {
                            RunUploadStep(document);
                        }
                    }
                    catch (Exception ex)
                    {
                        Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceCheckIn(), Strings.LogStepFormat(), Strings.StepUpload(), ex.Message);
                    }
                    // Failure sets -800 and failed. The failure message replaces strBaseErrMsg
                    // rather than being appended to it.
                    exportStatus = -800;
                    result = Strings.ResultFailed();
                    strBaseErrMsg = errorMessage;
                }
                else
                {
                    try
                    {
                        if (stepsStarted)
                        {
                            RunCheckInStep(document);
                        }
                    }
                    catch (Exception ex)
                    {
                        Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceCheckIn(), Strings.LogStepFormat(), Strings.StepCheckIn(), ex.Message);
                    }
                    strBaseErrMsg = "";
                    result = Strings.ResultExported();
                }
            }
            return bolStatus;
        }
        #endregion

        #region WriteFileToTarget
        /// <summary>
        /// Writes the target item and returns whether the commit succeeded. When ids are preserved,
        /// it first reserves the source item's id on the target through either a web-service POST
        /// or the client model. The commit route depends on the target's version family and
        /// applyItemValues, and permissions are migrated afterwards. On failure it sets
        /// exportStatus to -800 and appends the error to strBaseErrMsg.
        /// </summary>
        private bool WriteFileToTarget(FileItem targetItem, FileItem sourceItem, string itemUrl, bool itemExists, bool isRetry, out string statusInfo, out string warnings, out string message)
        {
            bool bolStatus = true;
            string errorMessage = string.Empty;
            statusInfo = Strings.DefaultStatus();
            warnings = Strings.DefaultWarnings();
            message = string.Empty;

            try
            {
                // Step timing and the current step name are recorded for progress reporting before
                // any remote call is made.
                stepStartTime = DateTime.Now;
                currentStep = Strings.StepWrite();
                epFileUrl = targetItem.GetParentFolder().GetUrl();

                if (ViewCollection.PreserveItemIds)
                {
                    // The source id is read from the source item's properties with int.Parse. A
                    // missing or non-numeric id throws into the outer catch, and the write then
                    // fails with that message.
                    FileItem existingItem = targetItem.GetList().GetItem("", targetItem.GetId(), int.Parse(sourceItem.GetProperties()[Strings.IdKey()].ToString()));
                    if (!existingItem.Exists())
                    {
                        // Id reservation runs only when no item with that id already exists on the
                        // target. The web-service route is checked first, so the client-model
                        // route runs only when the web service is not enabled.
                        if (ViewUpdater != null && ViewUpdater.UseWebService && ViewCollection.PreserveItemIds && !targetItem.Exists())
                        {
                            HttpWebRequest request = null;
                            HttpWebResponse response = null;
                            try
                            {
                                Stream requestStream = null;
                                Stream responseStream = null;
                                StreamReader reader = null;

                                request = (HttpWebRequest)WebRequest.Create(targetItem.GetWeb().GetServerUrl() + Strings.ServicePath());
                                request.ContentType = Strings.JsonContentType();
                                request.Headers.Add(Strings.AcceptHeader(), Strings.JsonContentType());
                                request.Method = Strings.PostMethod();
                                request.Credentials = ClientContextFactory2.GetCredentials();
                                ClientContextFactory2.PrepareRequest(request);

                                string folderUrl = string.Empty;
                                // When the parent folder is the list's root, the list URL is used.
                                // Otherwise the parent folder URL is used. Trailing slashes are
                                // removed in both cases, so a URL ending in a slash loses it. The
                                // comparison is culture-invariant and case-sensitive.
                                if (string.Equals(targetItem.GetList().GetRootFolderUrl(), targetItem.GetParentFolder().RelativeUrl, StringComparison.InvariantCulture))
                                {
                                    folderUrl = targetItem.GetList().GetUrl().Trim().TrimEnd('/');
                                }
                                else
                                {
                                    folderUrl = targetItem.GetParentFolder().GetUrl().Trim().TrimEnd('/');
                                }

                                // SecurityElement.Escape replaces XML-special characters (&, <, >,
                                // quotes) in both URLs before they are put into the formatted
                                // request body. The UTF-8 byte count then becomes the
                                // ContentLength.
                                byte[] buffer = Encoding.UTF8.GetBytes(string.Format(Strings.ReserveIdRequestFormat(), targetItem.GetWeb().GetId(), System.Security.SecurityElement.Escape(targetItem.GetList().GetRootFolderUrl()), sourceItem.GetProperties()[Strings.UniqueIdKey()], sourceItem.GetProperties()[Strings.IdKey()], System.Security.SecurityElement.Escape(folderUrl), Strings.RequestSuffix()));
                                int remaining = buffer.Length;
                                request.ContentLength = remaining;
                                requestStream = request.GetRequestStream();
                                int offset = 0;
                                // The body is written in 4096-byte chunks. For example, a
                                // 10000-byte body is written as 4096, 4096 and then the remaining
                                // 1808 bytes.
                                while (remaining > 0)
                                {
                                    if (remaining > 4096)
                                    {
                                        requestStream.Write(buffer, offset, 4096);
                                        remaining -= 4096;
                                        offset += 4096;
                                    }
                                    else
                                    {
                                        requestStream.Write(buffer, offset, remaining);
                                        break;
                                    }
                                }
                                requestStream.Close();

                                response = (HttpWebResponse)request.GetResponse();
                                responseStream = response.GetResponseStream();
                                reader = new StreamReader(responseStream);
                                // ExtractResponseValue receives the whole response text. Any
                                // failure while building, sending or reading the request is logged
                                // and swallowed.
                                ExtractResponseValue(reader.ReadToEnd());
                            }
                            catch (Exception ex)
                            {
                                Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceService(), Strings.LogReserveIdFailed(), ex.Message);
                            }
                            finally
                            {
                                if (response != null)
                                {
                                    response.Close();
                                }
                            }

                            // These lines run even when the reservation call failed. The target
                            // always takes the source id and is marked as existing, so the commit
                            // below treats it as an update.
                            targetItem.ResetStatus();
                            targetItem.SetItemId(int.Parse(sourceItem.GetProperties()[Strings.IdKey()].ToString()));
                            targetItem.SetIsExisting(true);
                        }
                        else if (ViewUpdater != null && ViewUpdater.UseClientModel && ViewCollection.PreserveItemIds && !targetItem.Exists())
                        {
                            string folderUrl = string.Empty;
                            if (string.Equals(targetItem.GetList().GetRootFolderUrl(), targetItem.GetParentFolder().RelativeUrl, StringComparison.InvariantCulture))
                            {
                                folderUrl = targetItem.GetList().GetUrl().Trim().TrimEnd('/');
                            }
                            else
                            {
                                folderUrl = targetItem.GetParentFolder().GetUrl().Trim().TrimEnd('/');
                            }

                            // Client-model reservation uses the same folder URL rule as the
                            // web-service route, and then applies the same id and existing-item
                            // marking.
                            ViewUpdater.ReserveItemId(targetItem.GetList().GetRootFolderUrl(), folderUrl, int.Parse(sourceItem.GetProperties()[Strings.IdKey()].ToString()), sourceItem.GetProperties()[Strings.UniqueIdKey()].ToString());
                            targetItem.ResetStatus();
                            targetItem.SetItemId(int.Parse(sourceItem.GetProperties()[Strings.IdKey()].ToString()));
                            targetItem.SetIsExisting(true);
                        }
                    }
                }

                // For this version family and newer, update details are built first. When any
                // metadata or date/user import flag is set, metadata is applied to the item before
                // the single Commit.
                if (SiteSettings.GetWeb().GetInfo().GetVersionFamily() >= Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2013)
                {
                    BuildItemUpdateDetails(targetItem);
                    if (importVersionMetadata || hasFieldValues || ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate || ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate || ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy || ColumnMappingTemplate.MetadataSettings.ImportFileModifiedBy)
                    {
                        UpdateItemMetadata(targetItem);
                        bolStatus = targetItem.Commit();
                    }
                    else
                    {
                        bolStatus = targetItem.Commit();
                    }
                }
                else if (applyItemValues)
                {
                    // For an existing item, values are applied without a Commit, so bolStatus
                    // stays at its initial true.
                    if (targetItem.Exists())
                    {
                        targetItem.SetAction(Strings.ActionUpdateValues());
                        ViewUpdater.ApplyItemValues(targetItem, importVersionMetadata);
                    }
                    else if (hasFieldValues)
                    {
                        // A new item with field values is committed first so it exists on the
                        // target. Its status is reset only if it was new before the commit, and
                        // then its values are applied.
                        bool isNewItem = !targetItem.Exists();
                        bolStatus = targetItem.Commit();
                        if (isNewItem)
                        {
                            targetItem.ResetStatus();
                        }
                        targetItem.SetAction(Strings.ActionUpdateValues());
                        ViewUpdater.ApplyItemValues(targetItem, true);
                    }
                    else
                    {
                        bolStatus = targetItem.Commit();
                    }

                    targetItem.ResetStatus();

                    if (bolStatus)
                    {
                        // For these two template ids, values are applied a second time after a
                        // successful commit.
                        if (SiteSettings.GetTemplateId() == 108 || SiteSettings.GetTemplateId() == 103)
                        {
                            targetItem.SetAction(Strings.ActionUpdateValues());
                            ViewUpdater.ApplyItemValues(targetItem, true);
                        }
                    }

                    statusInfo = targetItem.GetInfo().ToString();

                    // A failed metadata update does not fail the write. It only appends a note to
                    // strBaseErrMsg.
                    if (bolStatus && !UpdateItemMetadata(targetItem))
                    {
                        strBaseErrMsg = AppendMessage(strBaseErrMsg, Strings.MetadataUpdateFailed());
                    }
                }
                else
                {
                    bolStatus = targetItem.Commit();
                }

                // The item is refreshed so the parent folder URL and the final status come from
                // the target's current state.
                targetItem.Refresh();
                epFileUrl = targetItem.GetParentFolder().GetUrl();

                // Permissions are migrated only after a successful write, when migration is on,
                // the option is not DoNotMigrate and the source web reports a known version
                // family.
                if (bolStatus && migratePermissions && targetItem != null && ExportConfig.PermissionSettings.option != Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate && FieldMappingSource.GetWeb().GetInfo().GetVersionFamily() > Pelvera.SharePoint.Remoting.SPVersionFamily.None)
                {
                    MigrateItemPermissions(targetItem, itemUrl, itemExists, sourceItem);
                }

                statusInfo = targetItem.GetInfo().ToString();
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                bolStatus = false;
            }
            finally
            {
                if (!bolStatus)
                {
                    exportStatus = -800;
                    result = Strings.ResultFailed();
                    // AppendMessage keeps any notes already in strBaseErrMsg and adds the error
                    // after them.
                    strBaseErrMsg = AppendMessage(strBaseErrMsg, errorMessage);
                }
            }
            return bolStatus;
        }
        #endregion

        #region WriteItemWithoutVersion
        /// <summary>
        /// Writes an item without version handling and returns whether the commit succeeded. Unlike
        /// WriteFileToTarget, it sets result to exported on success and replaces strBaseErrMsg with
        /// the error on failure.
        /// </summary>
        private bool WriteItemWithoutVersion(FileItem targetItem, FileItem sourceItem, string itemUrl, bool itemExists, out string statusInfo, out string warnings)
        {
            bool bolStatus = true;
            string errorMessage = string.Empty;
            statusInfo = Strings.DefaultStatus();
            warnings = "";

            try
            {
                stepStartTime = DateTime.Now;
                currentStep = Strings.StepWrite();
                // epFileUrl takes the item's own URL here, whereas WriteFileToTarget records the
                // parent folder URL.
                epFileUrl = targetItem.GetUrl();

                // Only for the SharePoint2010 version family with applyItemValues set: the
                // folder-name property is set from itemFullPath and folder values are applied. An
                // existing item gets no Commit.
                if (applyItemValues && SiteSettings.GetWeb().GetInfo().GetVersionFamily() == Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2010)
                {
                    targetItem.SetProperty(Strings.FolderNameField(), itemFullPath);
                    if (targetItem.Exists())
                    {
                        ViewUpdater.ApplyFolderValues(targetItem, importVersionMetadata);
                    }
                    else if (hasFieldValues)
                    {
                        bolStatus = targetItem.Commit();
                        ViewUpdater.ApplyFolderValues(targetItem, importVersionMetadata);
                    }
                    else
                    {
                        // With no field values to apply, the item is committed with its action set
                        // to the folder-name field instead.
                        targetItem.SetAction(Strings.FolderNameField());
                        bolStatus = targetItem.Commit();
                    }
                }
                else
                {
                    bolStatus = targetItem.Commit();
                }

                // The return value of UpdateItemMetadata is ignored here, so a metadata failure
                // neither fails the write nor adds a note.
                UpdateItemMetadata(targetItem);
                statusInfo = targetItem.GetInfo().ToString();

                // Unlike WriteFileToTarget, this check does not require a successful commit before
                // permissions are migrated.
                if (migratePermissions && targetItem != null && ExportConfig.PermissionSettings.option != Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate && FieldMappingSource.GetWeb().GetInfo().GetVersionFamily() > Pelvera.SharePoint.Remoting.SPVersionFamily.None)
                {
                    MigrateItemPermissions(targetItem, itemUrl, itemExists, sourceItem);
                }
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                bolStatus = false;
            }
            finally
            {
                if (!bolStatus)
                {
                    exportStatus = -800;
                    result = Strings.ResultFailed();
                    strBaseErrMsg = errorMessage;
                }
                else
                {
                    strBaseErrMsg = "";
                    result = Strings.ResultExported();
                }
            }
            return bolStatus;
        }
        #endregion

        #region BuildMetadataText
        /// <summary>
        /// Builds one text from the matched data row for a DocumentFile, covering each mapped
        /// column except six excluded internal names. hasValues reports whether AppendFieldValue
        /// found any value. Returns empty when nothing was appended or when the whole loop fails.
        /// </summary>
        private string BuildMetadataText(DocumentFile document, DataRow row, out bool hasValues)
        {
            StringBuilder builder = new StringBuilder();
            hasValues = false;

            try
            {
                // Dates are read as local time while the row values are formatted. The finally
                // block sets Utc afterwards, even after a return, rather than restoring whatever
                // kind was set before.
                SiteSettings.SetDateTimeKind(DateTimeKind.Local);

                foreach (ColumnDefinition column in ViewCollection.ColumnMap.Keys)
                {
                    DataColumn dataColumn = ViewCollection.ColumnMap[column];
                    try
                    {
                        // The null test comes first, so GetInternalName is never called on a null
                        // column. The name tests ignore case under the invariant culture.
                        if (column == null
                            || string.Compare(Strings.ExcludedField1(), column.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(Strings.ExcludedField2(), column.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(Strings.ExcludedField3(), column.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(Strings.ExcludedField4(), column.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(Strings.ExcludedField5(), column.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(Strings.ExcludedField6(), column.GetInternalName(), true, CultureInfo.InvariantCulture) == 0)
                        {
                            continue;
                        }

                        string convertedValue = string.Empty;
                        string lookupNote = string.Empty;
                        string value = row[dataColumn].ToString();

                        // Lookup and user fields are resolved from the raw cell text first.
                        // ResolveLookupValue may write a note into lookupNote, which is then added
                        // to that field's text.
                        if (string.Equals(column.GetFieldType(), Strings.LookupFieldType(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(column.GetFieldType(), Strings.UserFieldType(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            value = ResolveLookupValue(value, column, ref lookupNote);
                        }

                        string fieldText = FormatFieldValue(document, column, value, out convertedValue, AssignMetadataFrom.LookUp);
                        fieldText = AppendMessage(fieldText, lookupNote);
                        AppendFieldValue(column, value, convertedValue, fieldText, builder, ref hasValues);
                    }
                    catch (Exception ex)
                    {
                        Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceItem(), Strings.LogFieldFailed(), ex.Message);
                    }
                }

                if (builder.Length == 0)
                {
                    return string.Empty;
                }
                return builder.ToString();
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceItem(), Strings.LogMetadataFailed(), ex.Message);
            }
            finally
            {
                SiteSettings.SetDateTimeKind(DateTimeKind.Utc);
            }
            return string.Empty;
        }

        /// <summary>
        /// FileItem counterpart of the overload above. It excludes three internal names and resets
        /// hasFieldValues at the start, leaving it for the called helpers to set again.
        /// </summary>
        private string BuildMetadataText(FileItem item, DataRow row, out bool hasValues)
        {
            StringBuilder builder = new StringBuilder();
            hasValues = false;

            try
            {
                SiteSettings.SetDateTimeKind(DateTimeKind.Local);
                hasFieldValues = false;

                foreach (ColumnDefinition column in ViewCollection.ColumnMap.Keys)
                {
                    try
                    {
                        // The column lookup is inside the per-column try, so a failed lookup skips
                        // only that column.
                        DataColumn dataColumn = ViewCollection.ColumnMap[column];
                        if (column == null
                            || string.Compare(Strings.ExcludedField1(), column.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(Strings.ExcludedField2(), column.GetInternalName(), true, CultureInfo.InvariantCulture) == 0
                            || string.Compare(Strings.ExcludedField3(), column.GetInternalName(), true, CultureInfo.InvariantCulture) == 0)
                        {
                            continue;
                        }

                        string value = row[dataColumn].ToString();
                        string convertedValue = string.Empty;
                        string lookupNote = string.Empty;

                        if (string.Equals(column.GetFieldType(), Strings.LookupFieldType(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(column.GetFieldType(), Strings.UserFieldType(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            value = ResolveLookupValue(value, column, ref lookupNote);
                        }

                        // Values are taken from the lookup row (AssignMetadataFrom.LookUp).
                        // FormatFieldValue returns the field's text and gives the converted value
                        // through convertedValue.
                        string fieldText = FormatFieldValue(item, column, value, out convertedValue, AssignMetadataFrom.LookUp);
                        fieldText = AppendMessage(fieldText, lookupNote);
                        AppendFieldValue(column, value, convertedValue, fieldText, builder, ref hasValues);
                    }
                    catch (Exception ex)
                    {
                        Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceItem(), Strings.LogFieldFailed(), ex.Message);
                    }
                }

                if (builder.Length == 0)
                {
                    return string.Empty;
                }
                return builder.ToString();
            }
            catch (Exception ex)
            {
                Logging.ExportLogger.GetInstance().WriteToLog(Strings.LogSourceItem(), Strings.LogMetadataFailed(), ex.Message);
            }
            finally
            {
                // Runs on every path, including the early returns above, so the date kind is
                // always set back to Utc.
                SiteSettings.SetDateTimeKind(DateTimeKind.Utc);
            }
            return string.Empty;
        }
        #endregion
    }
}
