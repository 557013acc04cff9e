/*
 * Applies imported folder metadata to SharePoint items and records the outcome of each processed
 * item in delimited log files. Folder dates, users and approval status are sent either through the
 * active server provider's metadata bypass or, for SharePoint 2010 targets, through client object
 * model edits that briefly change list settings and then restore them. The audit helpers build
 * text that explains how times, accounts and approval were handled, and FormatAuditString fills
 * the placeholders in such text. CreateTaskActivityPersistance opens the succeeded, failed and
 * updating writers that the persistence methods append to, and CloseTaskActivityPersistance must
 * come last to release them together with the reader and the export result. Per-item fields such
 * as currentValueUpdate, currentProcessingStatusInitial and lastErrorCode are shared between these
 * methods and are reset after each succeeded row is written.
 */
using System;
using System.IO;
using System.Text;
using System.Data;
using System.Web.Services;
using System.Linq;

using System.Collections.Generic;

using Pelvera.Windows.WebService;
using Pelvera.Windows.IO.OleDb;
using Pelvera.Windows.DataBase.Utility;
using Pelvera.Windows.Application.Xml;
using Pelvera.Windows.Threading;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Usage;
using Pelvera.Windows.Application.Logging;

using Pelvera.DocKIT.Controls;
using Pelvera.DocKIT.Common;
using Pelvera.DocKIT.DataBase.Processing;
using Pelvera.DocKIT.AllList.Updating.DocKITListManagement12;
using Pelvera.DocKIT.AllList.Updating.Schema;

using Microsoft.SharePoint.Client;

namespace Pelvera.DocKIT.AllList.Updating
{
    public partial class JetResultManagement : DatabaseConnectionBase, ITaskRunner
    {
        /// <summary>
        /// Pushes the current folder's approval status, system dates and system users to the
        /// exported item. With a bypass-capable provider it builds one SPMetadataUpdateDetails
        /// whose UpdateType flags accumulate block by block. Without one, a SharePoint 2010 target
        /// falls back to SetItemLevelContentProperties, and any other server gets nothing. The
        /// return value is true on every path, so a caller cannot learn of a failure from it.
        /// </summary>
        private bool UpdateContentPropertyValues(ExportedItem exportedItem)
        {
            bool result = true;

            
            // The null test comes first, so IsMetadataBypassSupported is only read on a helper
            // that exists.
            if (this.ActiveServerProviderHelper != null && this.ActiveServerProviderHelper.IsMetadataBypassSupported)
            {
                SPMetadataUpdateDetails metadataDetails = new SPMetadataUpdateDetails();
                // The details start with no flags. Each block below ORs in its own flag, and the
                // final check sends nothing when no block added one.
                metadataDetails.UpdateType = SPMetadataUpdateType.UpdateNone;
                // The values come from the current folder fields, so the details are marked as a
                // folder.
                metadataDetails.IsFolder = true;
                // Taken directly from the metadata setting
                // AllowSP2010ListItemLastVersionSuppressUpdate, whatever the other settings are.
                metadataDetails.AllowUnsafeUpdates = JetSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                // Approval is sent only when the target library has content approval and the
                // folder approval setting is not NotApplicable. The status and comment come from
                // the current folder fields.
                if (currentTargetLibrary.HasContentApproval && JetSettings.Metadata.FolderContentApprovalStatus != ContentApprovalStatusOptions.NotApplicable)
                {
                    metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
                    metadataDetails.ApprovalStatusType = currentFolderApprovalStatus;
                    metadataDetails.Comment = currentFolderApprovalStatusComment;
                }

                // Either date setting turns on the system date flag. SystemDateUpdateType then
                // records which of the two dates are actually included.
                if (JetSettings.Metadata.ImportFolderCreatedDate || JetSettings.Metadata.ImportFolderModifiedDate)
                {
                    metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

                    if (JetSettings.Metadata.ImportFolderCreatedDate)
                    {
                        metadataDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;

                        // A created date equal to DateTime.MinValue counts as absent. In that case
                        // the local created date is sent and marked Local; otherwise the stored
                        // date is sent and marked Utc.
                        if (currentFolderCreatedDate.CompareTo(DateTime.MinValue) == 0)
                        {
                            metadataDetails.CreatedKind = DocKITListManagement12.DateTimeKind.Local;
                            metadataDetails.Created = currentFolderCreatedLocalDate;
                        }
                        else
                        {
                            metadataDetails.CreatedKind = DocKITListManagement12.DateTimeKind.Utc;
                            metadataDetails.Created = currentFolderCreatedDate;
                        }
                    }

                    if (JetSettings.Metadata.ImportFolderModifiedDate)
                    {
                        metadataDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;

                        // Same MinValue rule as the created date: no modified value means the
                        // local modified date is sent, marked Local.
                        if (currentFolderModifiedDate.CompareTo(DateTime.MinValue) == 0)
                        {
                            metadataDetails.ModifiedKind = DocKITListManagement12.DateTimeKind.Local;
                            metadataDetails.Modified = currentFolderModifiedLocalDate;
                        }
                        else
                        {
                            metadataDetails.ModifiedKind = DocKITListManagement12.DateTimeKind.Utc;
                            metadataDetails.Modified = currentFolderModifiedDate;
                        }

                    }


                }

                // Users are sent when at least one of the created-by or modified-by ids differs
                // from the system account id resource. When both equal it, the user flag stays off
                // and neither id is sent.
                if (currentFolderCreatedById != Properties.Resources.dockit_cmnstrSystemAccountId || currentFolderModifiedById != Properties.Resources.dockit_cmnstrSystemAccountId)
                {
                    metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;

                    // Both settings on gives both user flags, and created-by alone gives that flag
                    // only. Every other case, including neither setting being on, selects
                    // modified-by alone.
                    if (JetSettings.Metadata.ImportFolderCreatedBy && JetSettings.Metadata.ImportFolderModifiedBy)
                    {
                        metadataDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    else if (JetSettings.Metadata.ImportFolderCreatedBy)
                    {
                        metadataDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                    }
                    else
                    {
                        metadataDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }

                    // Both ids are assigned, whichever user flags were chosen above.
                    metadataDetails.CreatedBy = currentFolderCreatedById;
                    metadataDetails.ModifiedBy = currentFolderModifiedById;
                }

                // A single call sends all accumulated changes, keyed by the item's Jet
                // server-relative URL. When no flag was set, no request is made.
                if (metadataDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
                {
                    this.ActiveServerProviderHelper.UpdateMetadata(exportedItem.JetServerRelativeUrl, metadataDetails);
                }

            }
            else if (exportedItem.DocKITClient.IsThisSharePoint2010JetServer())
            {
                // Without the bypass, only SharePoint 2010 targets get folder metadata, and they
                // get it through direct list item edits.
                SetItemLevelContentProperties(exportedItem);
            }

            return result;
        }

        /// <summary>
        /// Builds the audit note that says how imported created and modified times were recorded,
        /// or returns an empty string when no note applies. Files get a note when a file date
        /// setting is on and there is no bypass-capable helper; folders follow the same rule with
        /// the folder date settings. isInformationRow chooses between the information-row and
        /// comment-line wording, and a suffix naming the original file or folder is appended.
        /// </summary>
        private string GetJetImportAudit(bool isFile, bool isInformationRow)
        {
            string strMsg = string.Empty;

            bool isFileValue = false;
            bool isInformationRowValue = false;
            try
            {
                isFileValue = isFile;
                isInformationRowValue = isInformationRow;

                // Null Metadata yields an empty note rather than an exception.
                if (JetSettings.Metadata != null)
                {
                    if (isFileValue)
                    {
                        // A null helper and a helper without bypass support both count as having
                        // no bypass.
                        if ((JetSettings.Metadata.ImportFileCreatedDate || JetSettings.Metadata.ImportFileModifiedDate) && (ActiveServerProviderHelper == null || (!ActiveServerProviderHelper.IsMetadataBypassSupported)))
                        {
                            if (isInformationRowValue)
                            {
                                strMsg = Properties.Resources.dockit_strImportedTimesAsInformationRow;
                            }
                            else
                            {
                                strMsg = Properties.Resources.dockit_strImportedTimesAsCommentLine;
                            }

                            strMsg += Properties.Resources.dockit_strImportedTimesFromOriginalFile;
                        }
                    }
                    else
                    {
                        if (JetSettings.Metadata.ImportFolderCreatedDate || JetSettings.Metadata.ImportFolderModifiedDate)
                        {
                            if (ActiveServerProviderHelper == null || (!ActiveServerProviderHelper.IsMetadataBypassSupported))
                            {
                                if (isInformationRowValue)
                                {
                                    strMsg = Properties.Resources.dockit_strImportedTimesAsInformationRow;
                                }
                                else
                                {
                                    strMsg = Properties.Resources.dockit_strImportedTimesAsCommentLine;
                                }

                                strMsg += Properties.Resources.dockit_strImportedTimesFromOriginalFolder;
                            }
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                // On failure the error is logged and the folder suffix is appended to whatever
                // text was already built, so the result may hold only the suffix.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.dockit_ErrorLog_JetResult, Properties.Resources.dockit_cmnstrActivityUpdateTimeAudit, exp.Message);
                strMsg += Properties.Resources.dockit_strImportedTimesFromOriginalFolder;
            }

            return strMsg;
        }

        /// <summary>
        /// Same structure as GetJetImportAudit, but driven by the created-by and modified-by
        /// settings and using the account wording for information rows or comment lines. The file
        /// branch and the folder branch both append the original-folder suffix. An empty string
        /// means that no account note applies.
        /// </summary>
        private string GetJetImportAuditAccount(bool isFile, bool isInformationRow)
        {
            string strMsg = string.Empty;

            bool isFileValue = false;
            bool isInformationRowValue = false;
            try
            {
                isFileValue = isFile;
                isInformationRowValue = isInformationRow;

                if (JetSettings.Metadata != null)
                {
                    if (isFileValue)
                    {
                        // For files, at least one of the two account settings must be on and the
                        // bypass must be unavailable.
                        if ((JetSettings.Metadata.ImportFileCreatedBy || JetSettings.Metadata.ImportFileModifiedBy) && (ActiveServerProviderHelper == null || (!ActiveServerProviderHelper.IsMetadataBypassSupported)))
                        {
                            if (isInformationRowValue)
                            {
                                strMsg = Properties.Resources.dockit_strImportedAccountAsInformationRow;
                            }
                            else
                            {
                                strMsg = Properties.Resources.dockit_strImportedAccountAsCommentLine;
                            }

                            strMsg += Properties.Resources.dockit_strImportedTimesFromOriginalFolder;
                        }
                    }
                    else
                    {
                        if (JetSettings.Metadata.ImportFolderCreatedBy || JetSettings.Metadata.ImportFolderModifiedBy)
                        {
                            if (ActiveServerProviderHelper == null || (!ActiveServerProviderHelper.IsMetadataBypassSupported))
                            {
                                if (isInformationRowValue)
                                {
                                    strMsg = Properties.Resources.dockit_strImportedAccountAsInformationRow;
                                }
                                else
                                {
                                    strMsg = Properties.Resources.dockit_strImportedAccountAsCommentLine;
                                }

                                strMsg += Properties.Resources.dockit_strImportedTimesFromOriginalFolder;
                            }
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                // Logged under the account audit activity, then the same suffix is appended as in
                // the date audit.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.dockit_ErrorLog_JetResult, Properties.Resources.dockit_cmnstrActivityUpdateAccountAudit, exp.Message);
                strMsg += Properties.Resources.dockit_strImportedTimesFromOriginalFolder;
            }

            return strMsg;
        }

        /// <summary>
        /// Returns an approval note: the respected text when the row source has content approval,
        /// and the bypassed text when it does not. A note is produced only when the file or folder
        /// approval setting is not NotApplicable and there is no bypass-capable helper. Any
        /// exception, including a null rowSource reaching HasContentApproval, is logged and gives
        /// the unknown-expectation text.
        /// </summary>
        private string GetJetImportAuditApproval(bool isFile, RecycleBin rowSource)
        {
            string strMsg = string.Empty;

            bool isFileValue = false;
            RecycleBin rowSourceValue = null;
            try
            {
                rowSourceValue = rowSource;
                isFileValue = isFile;

                if (isFileValue)
                {
                    // For files the Metadata null test sits in the same condition, so null
                    // settings give an empty note.
                    if (JetSettings.Metadata != null && JetSettings.Metadata.FileContentApprovalStatus != ContentApprovalStatusOptions.NotApplicable && (ActiveServerProviderHelper == null || (!ActiveServerProviderHelper.IsMetadataBypassSupported)))
                    {
                        if (rowSourceValue.HasContentApproval)
                        {
                            strMsg = Properties.Resources.dockit_ApprovalExpectationRespected;
                        }
                        else
                        {
                            strMsg = Properties.Resources.dockit_ApprovalExpectationBypassed;
                        }
                    }
                }
                else
                {
                    // For folders the settings test and the bypass test are nested, but the
                    // outcome matches the file branch.
                    if (JetSettings.Metadata != null && JetSettings.Metadata.FolderContentApprovalStatus != ContentApprovalStatusOptions.NotApplicable)
                    {
                        if (ActiveServerProviderHelper == null || (!ActiveServerProviderHelper.IsMetadataBypassSupported))
                        {
                            if (rowSourceValue.HasContentApproval)
                            {
                                strMsg = Properties.Resources.dockit_ApprovalExpectationRespected;
                            }
                            else
                            {
                                strMsg = Properties.Resources.dockit_ApprovalExpectationBypassed;
                            }
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.dockit_ErrorLog_JetResult, Properties.Resources.dockit_cmnApprovalExpectation, exp.Message);
                strMsg = Properties.Resources.dockit_ApprovalExpectationUnknown;
            }

            return strMsg;
        }

        /// <summary>
        /// Fills the library path, current time, server name and metadata placeholders of an audit
        /// string. In the Excel 2010 branch every comma in the template becomes a semicolon before
        /// any value is inserted, so commas inside the inserted path, time or server values
        /// survive. The metadata value keeps its own separators when it already contains a
        /// semicolon, and otherwise has its commas turned into semicolons. Any exception gives an
        /// empty string.
        /// </summary>
        private string FormatAuditString(string auditString, bool isExcel2010)
        {
            string result = string.Empty;
            // Read once, so both branches insert the same metadata value. A null value would throw
            // at Contains in the Excel branch and end in the catch.
            string strMetadaValue = commonValueMetadata;

            try
            {
                result = auditString;

                if (isExcel2010)
                {
                    // Separators are replaced first. Doing this after the inserts would also
                    // change commas inside the inserted values.
                    result = result.Replace(Properties.Resources.dockit_cmnstrComma, Properties.Resources.dockit_cmnstrSemiColon);
                    result = result.Replace(Properties.Resources.dockit_cmnstrDocKITLibInf, currentJetPathText);
                    // DateTime.Now.ToString uses the current culture's format, so the stamp looks
                    // different on machines with different locales.
                    result = result.Replace(Properties.Resources.dockit_cmnstrDateTimeInAudit, DateTime.Now.ToString());
                    result = result.Replace(Properties.Resources.dockit_cmnstrServerInAudit, currentServerName);
                    // For example, a metadata value of a,b is inserted as a;b, while a;b,c is
                    // inserted unchanged because it already contains a semicolon.
                    if (strMetadaValue.Contains(Properties.Resources.dockit_cmnstrSemiColon))
                    {
                        result = result.Replace(Properties.Resources.dockit_cmnstrMetadataInAudit, strMetadaValue);
                    }
                    else
                    {
                        result = result.Replace(Properties.Resources.dockit_cmnstrMetadataInAudit, strMetadaValue.Replace(Properties.Resources.dockit_cmnstrComma, Properties.Resources.dockit_cmnstrSemiColon));
                    }
                }
                else
                {
                    result = result.Replace(Properties.Resources.dockit_cmnstrDocKITLibInf, currentJetPathText);
                    result = result.Replace(Properties.Resources.dockit_cmnstrDateTimeInAudit, DateTime.Now.ToString());
                    result = result.Replace(Properties.Resources.dockit_cmnstrMetadataInAudit, strMetadaValue);
                    result = result.Replace(Properties.Resources.dockit_cmnstrServerInAudit, currentServerName);
                }
            }
            catch (Exception exp)
            {
                // An empty result means the caller gets no audit text instead of a half-filled
                // template.
                result = "";
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Properties.Resources.dockit_ErrorLog_FormatAudit,Properties.Resources.dockit_cmnstrExceptioninFormatAudit, exp.Message);
            }
            return result;
        }

        /// <summary>
        /// Applies folder dates, users and approval to one item through the SharePoint client
        /// object model. It loads the file's list item and parent list, and continues only when
        /// currentLibrary.IsDropOffLibrary(clientLibrary) returns true. Inside a server-side
        /// exception handling scope it turns off versioning and may adjust moderation while it
        /// writes Created, Modified, Author and Editor, and the finally part writes back the list's
        /// original versioning and moderation settings. Approval that the scope did not set is
        /// applied in a separate request. Failures are logged and not rethrown.
        /// </summary>
        private void SetItemLevelContentProperties(ExportedItem exportedItem)
        {
            try
            {
                // Nothing is done while the currentExportedItem field is null.
                if (currentExportedItem != null)
                {
                // At least one folder date or user setting must be on, or the folder approval
                // setting must be something other than NotApplicable; otherwise no request is
                // made.
                if (JetSettings.Metadata.ImportFolderCreatedDate || JetSettings.Metadata.ImportFolderModifiedDate || JetSettings.Metadata.ImportFolderCreatedBy || JetSettings.Metadata.ImportFolderModifiedBy || JetSettings.Metadata.FolderContentApprovalStatus != ContentApprovalStatusOptions.NotApplicable)
                {
                // The context is requested for the client's web address, and the file is found by
                // its exported server-relative URL, not by the Jet URL that the bypass path uses.
                ClientContext clientContext = exportedItem.DocKITClient.RequestManager.GetClientContext(exportedItem.DocKITClient.BinaryDocKITServerWebAddress);

                string strServerRelativeUrl = exportedItem.ExportedServerRelativeUrl;

                Microsoft.SharePoint.Client.File currentFile = clientContext.Web.GetFileByServerRelativeUrl(strServerRelativeUrl);

                ListItem listItem = currentFile.ListItemAllFields;

                List list = listItem.ParentList;

                // The list and the item are loaded in one batch. This ExecuteQuery fetches both,
                // so the list's original settings can be captured in clientLibrary before anything
                // changes.
                clientContext.Load(list);
                clientContext.Load(listItem);

                clientContext.ExecuteQuery();

                // Two snapshots: one of the configured target library and one of the list as
                // loaded from the server. clientLibrary keeps the original versioning and
                // moderation values that are used later to restore the list.
                JetLibrary currentLibrary = new JetLibrary(currentTargetLibrary);
                JetLibrary clientLibrary = new JetLibrary(list);

                if (currentLibrary.IsDropOffLibrary(clientLibrary))
                {
                    bool isItemApprovalUpdateRequired = false;
                    bool isApprovalMethodChanged = true;

                    if (isApprovalMethodChanged)
                    {
                        if (JetSettings.Metadata.ImportFolderCreatedDate || JetSettings.Metadata.ImportFolderModifiedDate || JetSettings.Metadata.ImportFolderCreatedBy || JetSettings.Metadata.ImportFolderModifiedBy)
                        {
                            // ExceptionHandlingScope queues try, catch and finally blocks that run
                            // on the server during the next ExecuteQuery, so the finally restore
                            // also runs when a field update fails there.
                            ExceptionHandlingScope scope = new ExceptionHandlingScope(clientContext);

                            using (scope.StartScope())
                            {
                                using (scope.StartTry())
                                {
                                    // On an approval library, an Approved status is written before
                                    // versioning is switched off, and approval is marked as
                                    // handled so the separate approval update below is skipped.
                                    if (currentTargetLibrary.HasContentApproval && this.currentFolderApprovalStatus == SPContentApprovalStatusType.Approved)
                                    {
                                        listItem["_ModerationStatus"] = (int)currentFolderApprovalStatus;
                                        listItem["_ModerationComments"] = currentFolderApprovalStatusComment;

                                        listItem.Update();

                                        isItemApprovalUpdateRequired = true;
                                    }
                                    else if (!currentTargetLibrary.HasContentApproval && currentTargetLibrary.IsModerationRequired)
                                    {
                                        // When the target has no content approval but requires
                                        // moderation, moderation is switched on for the list.
                                        list.EnableModeration = true;
                                        list.Update();
                                    }

                                    list.EnableVersioning = false;// Avoiding multiple versions while system property update operation
                                    list.Update();

                                    if (JetSettings.Metadata.ImportFolderCreatedDate)
                                    {
                                        // The same MinValue rule as the bypass path chooses
                                        // between the local and the UTC created date.
                                        if (currentFolderCreatedDate.CompareTo(System.DateTime.MinValue) == 0)
                                        {
                                            listItem["Created"] = currentFolderCreatedLocalDate;
                                        }
                                        else
                                        {
                                            listItem["Created"] = currentFolderCreatedDate;
                                        }
                                    }

                                    if (JetSettings.Metadata.ImportFolderModifiedDate)
                                    {
                                        if (currentFolderModifiedDate.CompareTo(System.DateTime.MinValue) == 0)
                                        {
                                            // A MinValue modified date likewise falls back to the
                                            // local modified date.
                                            listItem["Modified"] = currentFolderModifiedLocalDate;
                                        }
                                        else
                                        {
                                            listItem["Modified"] = currentFolderModifiedDate;
                                        }
                                    }

                                    // Author falls back to the connected user's id when the
                                    // created-by setting is off or the folder's creator is the
                                    // system account, so this block writes Author in every case.
                                    if (JetSettings.Metadata.ImportFolderCreatedBy)
                                    {
                                        if (currentFolderCreatedById == Properties.Resources.dockit_cmnstrSystemAccountId)
                                        {
                                            listItem["Author"] = clientContext.Web.CurrentUser.Id;
                                        }
                                        else
                                        {
                                            listItem["Author"] = currentFolderCreatedById;
                                        }
                                    }
                                    else
                                    {
                                        listItem["Author"] = clientContext.Web.CurrentUser.Id;
                                    }

                                    // Editor follows the same fallback as Author, using the
                                    // modified-by setting and id.
                                    if (JetSettings.Metadata.ImportFolderModifiedBy)
                                    {
                                        if (currentFolderModifiedById == Properties.Resources.dockit_cmnstrSystemAccountId)
                                        {
                                            listItem["Editor"] = clientContext.Web.CurrentUser.Id;
                                        }
                                        else
                                        {
                                            listItem["Editor"] = currentFolderModifiedById;
                                        }
                                    }
                                    else
                                    {
                                        listItem["Editor"] = clientContext.Web.CurrentUser.Id;
                                    }

                                    // With content approval, Approved switches moderation off for
                                    // the list before the status and comment are written to the
                                    // item again. Pending writes nothing, but still counts as
                                    // handled, so the separate approval update below is skipped.
                                    if (currentTargetLibrary.HasContentApproval)
                                    {
                                        if (this.currentFolderApprovalStatus == SPContentApprovalStatusType.Approved)
                                        {
                                            list.EnableModeration = false;
                                            list.Update();

                                            listItem["_ModerationStatus"] = (int)currentFolderApprovalStatus;
                                            listItem["_ModerationComments"] = currentFolderApprovalStatusComment;

                                            isItemApprovalUpdateRequired = true;
                                        }
                                        else if (this.currentFolderApprovalStatus == SPContentApprovalStatusType.Pending)
                                        {
                                            isItemApprovalUpdateRequired = true;
                                        }
                                    }

                                    // A single Update queues every field set above in the same
                                    // server request.
                                    listItem.Update();
                                }
                                // The catch block is empty, so a server-side failure inside the
                                // try part is swallowed and execution moves to the finally part.
                                using (scope.StartCatch())
                                {
                                }
                                using (scope.StartFinally())
                                {
                                    // The original settings captured in clientLibrary are written
                                    // back, undoing the versioning and moderation changes made
                                    // above.
                                    list.EnableVersioning = clientLibrary.EnableVersioning;
                                    list.EnableMinorVersions = clientLibrary.EnableMinorVersions;
                                    list.EnableModeration = clientLibrary.EnableModeration;
                                    list.Update();
                                }
                            }

                            // This ExecuteQuery sends the whole queued scope in one request and
                            // reloads the item.
                            clientContext.Load(listItem);

                            clientContext.ExecuteQuery();
                        }
                    }

                    // Also reached when only the approval setting is on. Approval goes in its own
                    // request when the library has content approval and the scope did not already
                    // handle it.
                    if (currentTargetLibrary.HasContentApproval && !isItemApprovalUpdateRequired && JetSettings.Metadata.FolderContentApprovalStatus != ContentApprovalStatusOptions.NotApplicable)
                    {
                        listItem["_ModerationStatus"] = (int)currentFolderApprovalStatus;
                        listItem["_ModerationComments"] = currentFolderApprovalStatusComment;

                        listItem.Update();

                        clientContext.ExecuteQuery();
                    }

                    // A new snapshot is taken from the list object after the updates. When
                    // IsDropOffLibrary no longer returns true against it, a warning with a
                    // workaround text is logged.
                    JetLibrary newClientLibrary = new JetLibrary(list);

                    if (!currentLibrary.IsDropOffLibrary(newClientLibrary))
                    {
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                            Properties.Resources.UpdatingErrorLogJetResult,
                            Properties.Resources.dockit_cmnActivityJetResultManagement,
                            Properties.Resources.dockit_msgListCreatedModifiedDateTimeVersionAudit,
                            Properties.Resources.dockit_errWorkAroundCreatedModifiedDateTimeVersionAudit);
                    }
                }
                }
                }
            }
            catch (Exception exp)
            {
                // Any failure, on the client or on the server, is logged with the exception
                // message, and the caller is not told.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                Properties.Resources.dockit_ErrorLog_JetResult,
                Properties.Resources.dockit_cmnActivitySetItemLevelContentProperties,
                Properties.Resources.dockit_msgSetItemLevelContentPropertiesFailed,
                exp.Message
                );
            }
        }
        /// <summary>
        /// Returns the process result. It is null after CloseTaskActivityPersistance.
        /// </summary>
        public ExportProcessResult ExportResult
        {
            get
            {
                return jetExportProcessResult;
            }
        }

        /// <summary>
        /// The event source through which progress is reported, as UpdateExportProcessResult does.
        /// </summary>
        public TaskRunnerEventSource TaskRunnerEventSource
        {
            get
            {
                return selfTaskRunnerEventSource;
            }
        }

        #region "Task Activity Persistance Management"

        /// <summary>
        /// Prepares the per-run log files under activityLogPath. It creates the processing
        /// directory if it is missing and opens three Unicode writers there, overwriting any
        /// existing files. The succeeded and failed files get the same quoted header row joined by
        /// the Jet text delimiter. The updating file gets its header later, from the first row
        /// passed to UpdateProgressPersistance. If any step throws, the method logs the error and
        /// returns false, and writers opened before the failure stay assigned.
        /// </summary>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            bool returnOk = false;

            try
            {
                // The path is built by plain concatenation, so no separator is added between
                // activityLogPath and the resource suffix.
                currentProcessingLogPath = activityLogPath + Properties.Resources.dockit_cmnstrProcessingDir;
                currentOutputLogPath = activityLogPath + Properties.Resources.dockit_LogsDirectory;

                if (!System.IO.Directory.Exists(currentProcessingLogPath))
                {
                    System.IO.Directory.CreateDirectory(currentProcessingLogPath);
                }

                // An empty product delimiter falls back to the default from resources. The
                // persistence methods repeat this rule so that every row uses the same delimiter
                // as the header.
                string strExportTextDelimiter = Product.JetTextDelimiter;
                if (strExportTextDelimiter == string.Empty)
                {
                    strExportTextDelimiter = Properties.Resources.UpdatinginJETFormat;
                }

                // The false argument means overwrite, so each run starts with fresh files.
                jetExportSuccessWriter = new StreamWriter(currentProcessingLogPath + Properties.Resources.dockit_cmnstrSucceededCSV, false,
                    System.Text.Encoding.Unicode);
                jetExportSuccessWriter.WriteLine(
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infFileName) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_cmnstrSource) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infJetPath) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infSharePointPath) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infStatus) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_cmnstrError) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_cmnstrWarning) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infExportTime) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infReport));
                // Flushed at once, so the header reaches the file even if the run stops early.
                jetExportSuccessWriter.Flush();

                jetExportErrorWriter = new StreamWriter(currentProcessingLogPath + Properties.Resources.dockit_cmnstrFailedCSV, false,
                    System.Text.Encoding.Unicode);
                jetExportErrorWriter.WriteLine(
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infFileName) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_cmnstrSource) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infJetPath) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infSharePointPath) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infStatus) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_cmnstrError) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_cmnstrWarning) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infExportTime) + strExportTextDelimiter +
                    StringFormat.DoubleQuotes(Properties.Resources.dockit_infReport));
                jetExportErrorWriter.Flush();

                jetExportUpdatingWriter = new StreamWriter(currentProcessingLogPath + Properties.Resources.dockit_cmnstrUpdatingCSV, false,
                    System.Text.Encoding.Unicode);
                // Tells UpdateProgressPersistance to write the column names before its first data
                // row.
                createdHtmlHeader = true;

                jetExportUpdatingWriter.Flush();
                returnOk = true;
            }
            catch (Exception exp)
            {
                returnOk = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    Properties.Resources.dockit_cmnActivityUpdating,
                    Properties.Resources.dockit_cmnstrErrorDuringTaskPersistance,
                    exp.Message);
            }

            return returnOk;
        }

        /// <summary>
        /// Flushes, closes and disposes the three writers, then disposes the original data reader
        /// and the export result and sets them to null. It needs a prior successful
        /// CreateTaskActivityPersistance and a non-null reader and result, because each is used
        /// directly. It returns true whenever it completes.
        /// </summary>
        public bool CloseTaskActivityPersistance()
        {
            jetExportSuccessWriter.Flush();
            jetExportSuccessWriter.Close();
            jetExportSuccessWriter.Dispose();
            jetExportSuccessWriter = null;

            jetExportErrorWriter.Flush();
            jetExportErrorWriter.Close();
            jetExportErrorWriter.Dispose();
            jetExportErrorWriter = null;

            jetExportUpdatingWriter.Flush();
            jetExportUpdatingWriter.Close();
            jetExportUpdatingWriter.Dispose();
            jetExportUpdatingWriter = null;

            currentError = null;

            jetDataReaderOriginal.Dispose();
            jetDataReaderOriginal = null;

            jetExportProcessResult.Dispose();
            jetExportProcessResult = null;

            return true;
        }

        /// <summary>
        ///     Controls continuous retry while consecutive error count within the limit
        /// </summary>
        public bool CanReplicateImport
        {
            get
            {
                // Returns false only when the current code equals the last code and at least 1000
                // similar errors have been counted. For example, a count of 999 still allows
                // another try, while 1000 stops it.
                if (currentErrorCode == lastErrorCode)
                {
                    if (currentSimilarErrorCount >= 1000)
                        return false;
                    else
                        return true;
                }
                else
                    return true;
            }
        }

        /// <summary>
        /// Updates the run of consecutive similar errors that CanReplicateImport checks. The
        /// counter grows only when lastErrorCode is one of the configured error numbers, equals
        /// currentErrorCode and CountAsError is on. Every other case resets the counter to zero and
        /// makes lastErrorCode the new current code. For example, with CountAsError on, three calls
        /// with the same listed code A give counts 0, 1 and 2, because the first call only makes A
        /// current.
        /// </summary>
        public void ReUpdateContinuousFailureInfo()
        {
            try
            {
                if (JetSettings.ErrorNumbers.Contains(lastErrorCode))
                {

                    if (currentErrorCode == lastErrorCode && JetSettings.Metadata.CountAsError)
                        currentSimilarErrorCount++;
                    else
                    {
                        currentSimilarErrorCount = 0;
                        currentErrorCode = lastErrorCode;
                    }
                }
                else
                {
                    currentSimilarErrorCount = 0;
                    currentErrorCode = lastErrorCode;
                }
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    Properties.Resources.dockit_cmnActivityUpdating,
                    Properties.Resources.dockit_cmnstrFailureConfirmation,
                    exp.Message);
            }
        }

        public bool CreatedHTMLHeader
        {
            get
            {
                return htmlHeaderCreated;
            }
        }

        /// <summary>
        /// Appends one row for the current item to the succeeded file. The strToPersist format
        /// receives the delimiter first and then nine quoted fields. When lastErrorCode is negative
        /// or a value update text was collected, the item is also counted as a failure, written to
        /// the failed file and fed into the consecutive-error tracking. Afterwards the item is
        /// reported as updating through UpdateCurrentTarget and the per-item texts are cleared, so
        /// this must run after the item's fields are set and before the next item begins.
        /// </summary>
        private void UpdateToSucceededPersistance()
        {
            try
            {
                string strExportTextDelimiter = Product.JetTextDelimiter;
                if (strExportTextDelimiter == string.Empty)
                {
                    strExportTextDelimiter = Properties.Resources.UpdatinginJETFormat;
                }

                // When the writer is null, for example before CreateTaskActivityPersistance or
                // after CloseTaskActivityPersistance, nothing is written, counted or reset.
                if (jetExportSuccessWriter != null)
                {
                    string strToPersist = Properties.Resources.strToPersist;

                    jetExportSuccessWriter.WriteLine(strToPersist,
                        strExportTextDelimiter,
                        StringFormat.DoubleQuotes(currentStartProcessingTime),
                        StringFormat.DoubleQuotes(currentFileName),
                        StringFormat.DoubleQuotes(currentModifiedTime),
                        StringFormat.DoubleQuotes(lastErrorCode),
                        StringFormat.DoubleQuotes(currentValueUpdate),
                        StringFormat.DoubleQuotes(currentProcessingStatusInitial),
                        StringFormat.DoubleQuotes(currentArchivedModifiedBy),
                        StringFormat.DoubleQuotes(currentSourceServerRelativeUrl),
                        StringFormat.DoubleQuotes(currentValueUpdateExecuter)
                        );

                    // Flushed for each row, so a stopped run keeps every row written so far.
                    jetExportSuccessWriter.Flush();

                    // A failing item appears in both files, because its succeeded row is already
                    // written before this check.
                    if (lastErrorCode < 0 || currentValueUpdate != string.Empty)
                    {
                        totalExportedItemFailureCount++;
                        totalExportedListItemsCount++;

                        // Must run before the fields are cleared below, because it writes the same
                        // current values.
                        UpdateToFailedPersistance();
                        ReUpdateContinuousFailureInfo();
                    }

                    // The status is set to Updating only for the UpdateCurrentTarget call and is
                    // then cleared, together with both value update texts, ready for the next
                    // item.
                    currentUpdateResult = UpdateResult.Incomplete;
                    currentProcessingStatusInitial = Properties.Resources.Updating;
                    UpdateCurrentTarget();
                    currentProcessingStatusInitial = string.Empty;
                    currentValueUpdate = string.Empty;
                    currentValueUpdateExecuter = string.Empty;
                }
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                Properties.Resources.dockit_cmnActivityUpdating,
                Properties.Resources.dockit_cmnstrSucceededListFaliure,
                exp.Message);
            }
        }

        /// <summary>
        /// Writes the current item's fields to the failed file with the same format and field order
        /// as the succeeded row, then flushes. It changes no counters or fields, so counting and
        /// resetting are left to the caller.
        /// </summary>
        private void UpdateToFailedPersistance()
        {
            try
            {
                string strExportTextDelimiter = Product.JetTextDelimiter;
                if (strExportTextDelimiter == string.Empty)
                {
                    strExportTextDelimiter = Properties.Resources.UpdatinginJETFormat;
                }
                // Does nothing when the failed writer is not open.
                if (jetExportErrorWriter != null)
                {

                    string strFailedCSV = Properties.Resources.strToPersist;
                    jetExportErrorWriter.WriteLine(strFailedCSV,
                        strExportTextDelimiter,
                        StringFormat.DoubleQuotes(currentStartProcessingTime),
                        StringFormat.DoubleQuotes(currentFileName),
                        StringFormat.DoubleQuotes(currentModifiedTime),
                        StringFormat.DoubleQuotes(lastErrorCode),
                        StringFormat.DoubleQuotes(currentValueUpdate),
                        StringFormat.DoubleQuotes(currentProcessingStatusInitial),
                        StringFormat.DoubleQuotes(currentArchivedModifiedBy),
                        StringFormat.DoubleQuotes(currentSourceServerRelativeUrl),
                        StringFormat.DoubleQuotes(currentValueUpdateExecuter)
                        );

                    jetExportErrorWriter.Flush();
                }

            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                Properties.Resources.dockit_cmnActivityUpdating,
                Properties.Resources.dockit_cmnstrListFaliureConfirmation,
                exp.Message);
            }
        }

        /// <summary>
        /// Appends a row to the updating file: every column value of rowminimal, quoted and
        /// followed by the delimiter, and then the quoted expected action. The first call after
        /// CreateTaskActivityPersistance first writes a header from the row's column names, ending
        /// with the status caption, so the header follows the layout of the first row given. For
        /// example, a row with columns Name and Size writes the header Name, Size and status, then
        /// the two values and the action.
        /// </summary>
        private void UpdateProgressPersistance(DataRow rowminimal, string strActionExpected)
        {
            try
            {
                string strExportTextDelimiter = Product.JetTextDelimiter;
                if (strExportTextDelimiter == string.Empty)
                {
                    strExportTextDelimiter = Properties.Resources.UpdatinginJETFormat;
                }

                // A null row writes nothing and leaves the header pending for the next non-null
                // row.
                if (jetExportUpdatingWriter != null && rowminimal != null)
                {
                    if (createdHtmlHeader)
                    {
                        foreach (DataColumn currentDataColumn in rowminimal.Table.Columns)
                        {
                            jetExportUpdatingWriter.Write(StringFormat.DoubleQuotes(currentDataColumn.ColumnName) + strExportTextDelimiter);
                        }
                        jetExportUpdatingWriter.WriteLine(StringFormat.DoubleQuotes(Properties.Resources.dockit_infStatus));
                        // Cleared so the header is written only once per file.
                        createdHtmlHeader = false;
                    }

                    foreach (DataColumn currentDataColumn in rowminimal.Table.Columns)
                    {
                        jetExportUpdatingWriter.Write(StringFormat.DoubleQuotes(rowminimal[currentDataColumn]) + strExportTextDelimiter);
                    }
                    jetExportUpdatingWriter.WriteLine(StringFormat.DoubleQuotes(strActionExpected));
                    // Flushed for each row, so the progress file can be read while the run
                    // continues.
                    jetExportUpdatingWriter.Flush();
                }
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                Properties.Resources.dockit_cmnActivityUpdating,
                Properties.Resources.dockit_cmnstrProgressCSVStatus,
                exp.Message);
            }
        }

        /// <summary>
        /// Resets the counters, sizes, percentages, result and per-item texts for a new run, and
        /// stamps the start time with the current local time. That start time is the first field
        /// written in the succeeded and failed rows.
        /// </summary>
        private void ClearProgressInformation()
        {
            fKThreadSendPercent = 0;
            fkThreadsPercent = 0;
            totalExportedItemSuccessCount = 0;
            totalSourceItemSize = 0;
            totalExportedItemSize = 0;
            totalExportedFileItemsSize = 0;
            totalExportedItemsCount = 0;
            totalExportedFileItemFailureCount = 0;
            totalExportedSystemItemsCount = 0;
            totalExportedListItemsCount = 0;
            totalExportedFileItemSuccessCount = 0;
            totalExportedFolderItemSuccessCount = 0;
            totalExportedFolderItemsCount = 0;
            totalExportedItemFailureCount = 0;
            currentUpdateResult = UpdateResult.Incomplete;
            currentValueUpdate = string.Empty;
            currentValueUpdateExecuter = string.Empty;
            currentProcessingStatusInitial = string.Empty;
            currentStartProcessingTime = System.DateTime.Now;
        }

        /// <summary>
        /// Reports progress through the task runner event source. It recomputes the expected
        /// duration when one is defined, formats the event position and the succeeded, failed and
        /// unchanged counts against their totals, and passes them on together with the current
        /// process result. Exceptions are logged and progress is simply not reported for that call.
        /// </summary>
        private void UpdateExportProcessResult()
        {
            try
            {
                if (isDefinedTaskExpectedExecutionInSeconds)
                {
                    // For example, estimationPerYardage 2.0, progress 10, initial size 500 and
                    // total 50 give 2.0 × 10 + 500 / 50 = 30. The value is later cast to int, so
                    // any fraction is dropped.
                    definedTaskExpectedExecutionInSeconds = estimationPerYardage * estimationEventProgress + (double)totalInitialEstimatedSize / (double)estimationEventTotal;
                }

                string strTotalItemCount = estimationEventTotal.ToString();
                // Progress is shown one-based, so the event at zero-based position 4 of 50 reads
                // as 5 of 50.
                string strCounts = String.Format(Properties.Resources.UpdatingEventCount, (estimationEventProgress + 1).ToString(), estimationEventTotal.ToString());
                string strSucceededText = String.Format(Properties.Resources.UpdatingCountText, totalExportedItemSuccessCount.ToString(), totalExportedItemsCount.ToString());
                string strFailedText = String.Format(Properties.Resources.UpdatingCountText, totalExportedFileItemFailureCount.ToString(), totalExportedFileItemsCount.ToString());
                string strnChangedText = String.Format(Properties.Resources.UpdatingCountText, totalExportedFileItemUnmodifiedCount.ToString(), totalExportedFileItemsCheckedCount.ToString());

                selfTaskRunnerEventSource.InvokeProgress(currentExportProcessResult,
                    (int)definedTaskExpectedExecutionInSeconds, strTotalItemCount, strSucceededText, strnChangedText, strFailedText, strCounts, 2);
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    Properties.Resources.dockit_cmnActivityUpdating,
                    Properties.Resources.UpdatingActivityUpdateProcessResult,
                exp.Message);
            }
        }
        
        /// <param name="eventFile">Source event file</param>
        private void GetArchiveItemDetails(TaskFile eventFile)
        {
            // Fills currentArchivedModifiedBy, currentSourceServerRelativeUrl and sometimes
            // currentModifiedTime from the event file, for the row that the persistence methods
            // write. The branch is chosen by the exact runtime type, ExportedItem or
            // CParentProducingFile, so a subclass of either matches neither branch and leaves both
            // fields empty.
            if (eventFile != null)
            {
                try
                {
                    // Both fields are cleared first, so values from the previous item never carry
                    // over, even when a lookup below throws.
                    currentArchivedModifiedBy = string.Empty;
                    currentSourceServerRelativeUrl = string.Empty;
                    if (typeof(ExportedItem).Equals((eventFile).GetType()))
                    {
                        ExportedItem jetRecycleFile = (eventFile as ExportedItem);
                        // When the file is the target library's current item, the values come from
                        // the library itself: its web address, its server-relative URL and its
                        // edit time.
                        if (jetRecycleFile.Equals(currentTargetLibrary.CurrentItem))
                        {
                            currentArchivedModifiedBy = currentTargetLibrary.DocKITClient.BinaryDocKITServerWebAddress;
                            currentSourceServerRelativeUrl = currentTargetLibrary.ServerRelativeUrl;
                            currentModifiedTime = currentTargetLibrary.EditedAt.ToString();
                        }
                        else
                        {
                            currentArchivedModifiedBy = jetRecycleFile.GetJetSource().JetServerRelativeUrl;
                            // The lookup column is used only when it holds text. A null column
                            // name throws at Trim, and that exception is caught and logged with
                            // the column.
                            if (!string.IsNullOrWhiteSpace(currentJetLookUpColumn.Trim()))
                            {
                                // Null historic metadata gives an empty string rather than a
                                // lookup.
                                currentSourceServerRelativeUrl = (jetRecycleFile.JetHistoricMetaInformation != null) ? jetRecycleFile.JetHistoricMetaInformation[currentJetLookUpColumn].ToString() : string.Empty;
                            }
                            // An empty lookup result falls back to the file's server name.
                            if (string.IsNullOrEmpty(currentSourceServerRelativeUrl))
                            {
                                currentSourceServerRelativeUrl = jetRecycleFile.ServerName;
                            }
                        }
                    }
                    else if (typeof(CParentProducingFile).Equals((eventFile).GetType()))
                    {
                        CParentProducingFile jetFTCFile = (eventFile as CParentProducingFile);
                        currentArchivedModifiedBy = jetFTCFile.GetJetSource().JetServerRelativeUrl;
                        if (!string.IsNullOrWhiteSpace(currentJetLookUpColumn.Trim()))
                        {
                            currentSourceServerRelativeUrl = (jetFTCFile.JetHistoricMetaInformation != null) ? jetFTCFile.JetHistoricMetaInformation[currentJetLookUpColumn].ToString() : string.Empty;
                        }
                        if (string.IsNullOrEmpty(currentSourceServerRelativeUrl))
                        {
                            // For this file type the fallback prefers currentJetLibrary when it is
                            // set, and uses the server name otherwise.
                            currentSourceServerRelativeUrl = string.IsNullOrEmpty(currentJetLibrary) ? jetFTCFile.ServerName : currentJetLibrary;
                        }
                    }
                }
                catch (Exception exp)
                {

                    // The log entry carries the exception message and the lookup column name.
                    // Fields already set before the failure keep their empty or partly filled
                    // values.
                    Pelvera.Windows.Application.Logging.IErrorLogWriter errorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter;
                    string logCategory = Properties.Resources.UpdatingErrorLogJetResult;
                    string logActivity = Properties.Resources.UpdatingActivityGetArchiveItemDetails;
                    object[] logArguments = new object[] {
                                                exp.Message,
                                                currentJetLookUpColumn
                                            };
                    errorLogWriter.WriteToLog(logCategory, logActivity, logArguments);
                }
            }
            else
            {
                // A null event file is logged and both fields are emptied, while
                // currentModifiedTime is left as it is.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                                    Properties.Resources.UpdatingErrorLogJetResult,
                                                                Properties.Resources.UpdatingActivityGetArchiveItemDetails,
                Properties.Resources.UpdatingErrorGetArchiveItemDetails);
                currentArchivedModifiedBy = string.Empty;
                currentSourceServerRelativeUrl = string.Empty;
            }
        }
        /// <summary>
        /// Appends a value to one of two per-item texts, separated by the symbol break delimiter,
        /// and ignores null or empty values. With updateExecutor true the value goes to
        /// currentValueUpdate, and any content there makes UpdateToSucceededPersistance count the
        /// item as a failure. With false it goes to currentValueUpdateExecuter, prefixed with the
        /// URL prefix resource unless it already starts with the leading slash resource.
        /// </summary>
        private void WriteMetadataValueUpdates(string valueUpdate, bool updateExecutor)
        {
            if (!string.IsNullOrEmpty(valueUpdate))
            {
                if (updateExecutor)
                {
                    // The delimiter is added only when the text does not already end with it, so a
                    // value that ends in the delimiter does not get a second one.
                    if (currentValueUpdate != string.Empty && !currentValueUpdate.EndsWith(Properties.Resources.dockit_cmnstrSymbolBreakDelimiter))
                    {
                        currentValueUpdate += Properties.Resources.dockit_cmnstrSymbolBreakDelimiter;
                    }

                    currentValueUpdate += valueUpdate;
                }
                else
                {
                    // Here the delimiter is always added before the next value when there is
                    // existing text. For example, appending x and then y gives x, the delimiter,
                    // then y.
                    if (!string.IsNullOrEmpty(currentValueUpdateExecuter))
                    {
                        currentValueUpdateExecuter += Properties.Resources.dockit_cmnstrSymbolBreakDelimiter;
                    }

                    if (!valueUpdate.StartsWith(Properties.Resources.dockit_cmnstrLeadingSlash))
                    {
                        valueUpdate = Properties.Resources.dockit_cmnstrUrlPrefix + valueUpdate;
                    }

                    currentValueUpdateExecuter += valueUpdate;
                }
            }
        }

        //Property for LibrarySettings.
        public LibrarySettings JetLibraryConstraint
        {
            get
            {
                return jetLibraryClient;
            }
        }
        #endregion

    }
}
