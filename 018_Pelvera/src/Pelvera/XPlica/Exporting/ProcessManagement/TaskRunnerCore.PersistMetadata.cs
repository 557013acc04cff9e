/*
 * Builds and applies SharePoint system-field updates for exported documents, list items and
 * folders: approval status, created and modified dates, created-by and modified-by users, and the
 * discussion last-updated date. The values come from state held on the partial TaskRunnerCore
 * instance, namely the _file* and _folder* time and user-id fields, the content-approval status
 * and the column-mapping import flags. Each builder starts from UpdateNone and ORs in one flag per
 * group it fills. Updates go through _x64updater or through UpdateSystemData, chosen by updater
 * capability, server version family and content approval. PersistMetadata runs the check-out,
 * write and check-in cycle on SP14 servers.
 */
using System;
using System.Collections.Specialized;
using System.Globalization;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Content;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Returns a details object from the XPlicaListManagement12 namespace describing which
        /// system fields to write for the current file. It reads only instance state and settings.
        /// A caller can test UpdateType against UpdateNone to learn whether anything was requested,
        /// because every group of values sets its own flag.
        /// </summary>
        private Pelvera.XPlica.Exporting.XPlicaListManagement12.SPMetadataUpdateDetails PrepareSystemFieldsUpdateDetails(FileItem item)
        {
            // Declared outside the try so that both the catch block and the final return see the
            // same instance.
            XPlicaListManagement12.SPMetadataUpdateDetails metadataDetails = null;

            try
            {
                metadataDetails = new XPlicaListManagement12.SPMetadataUpdateDetails();
                // The starting value; every later group ORs its own flag in, so an untouched
                // object still reads UpdateNone.
                metadataDetails.UpdateType = XPlicaListManagement12.SPMetadataUpdateType.UpdateNone;
                // Unlike the list-item and folder builders, which force SuppressVersion to true,
                // this one follows _versionSuppressRequired.
                metadataDetails.SuppressVersion = this._versionSuppressRequired;
                metadataDetails.AllowUnsafeUpdates = this._taskSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                // Without an updater, or one that can update system metadata neither directly nor
                // by CSOM, the object comes back with UpdateNone and only the three settings above
                // filled in.
                if (this._x64updater != null)
                {
                    if (this._x64updater.CanUpdateSystemMetadata || this._x64updater.CanUpdateSystemMetadataByCsom)
                    {
                        // Approval status is written only when the destination list has content
                        // approval and the mapping does not say DoNotImport; the status and
                        // comment are the values already held in _contentApprovalStatus and
                        // _contentApprovalStatusComment.
                        if (this._destinationList.IsContentApprovalEnabled() &&
                        this._columnMappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.DoNotImport)
                        {
                            metadataDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateApprovalStatus;
                            metadataDetails.ApprovalStatusType = this._contentApprovalStatus;
                            metadataDetails.Comment = this._contentApprovalStatusComment;
                        }

                        // UpdateSystemDates marks that dates are present at all, while
                        // SystemDateUpdateType, built below, says which of created and modified to
                        // apply.
                        if (this._columnMappingSettings.MetadataSettings.ImportFileCreatedDate || this._columnMappingSettings.MetadataSettings.ImportFileModifiedDate)
                        {
                            metadataDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemDates;

                            if (this._columnMappingSettings.MetadataSettings.ImportFileCreatedDate == true)
                            {
                                metadataDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.UpdateCreated;
                                // DateTime.MinValue in the UTC field means no UTC time was
                                // captured. In that case the local time is sent and flagged Local;
                                // otherwise the UTC value is sent and flagged Utc, so the kind
                                // always matches the value chosen.
                                if (this._fileTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                                {
                                    metadataDetails.CreatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                                    metadataDetails.Created = this._fileTimeCreated;
                                }
                                else
                                {
                                    metadataDetails.CreatedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                                    metadataDetails.Created = this._fileTimeCreatedUtc;
                                }
                            }

                            if (this._columnMappingSettings.MetadataSettings.ImportFileModifiedDate == true)
                            {
                                metadataDetails.SystemDateUpdateType |= XPlicaListManagement12.SPSystemDateUpdateType.UpdateLastModified;
                                // Same rule as for the created date: a UTC value equal to
                                // DateTime.MinValue falls back to _fileTimeLastModified with kind
                                // Local.
                                if (this._fileTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                                {
                                    metadataDetails.ModifiedKind = XPlicaListManagement12.SPSystemDateTimeKind.Local;
                                    metadataDetails.Modified = this._fileTimeLastModified;
                                }
                                else
                                {
                                    metadataDetails.ModifiedKind = XPlicaListManagement12.SPSystemDateTimeKind.Utc;
                                    metadataDetails.Modified = this._fileTimeLastModifiedUtc;
                                }
                            }
                        }

                        // The ids are strings, and "0" stands for no user here. The user flag is
                        // set as soon as either id differs from "0", even if only one of them is
                        // meaningful.
                        if (this._fileCreatedById != "0" ||
                            this._fileModifiedById != "0")
                        {
                            metadataDetails.UpdateType |= XPlicaListManagement12.SPMetadataUpdateType.UpdateSystemUsers;

                            // SystemUserUpdateType is assigned here, not ORed. Both import flags
                            // give both bits; otherwise the branch below decides.
                            if (this._columnMappingSettings.MetadataSettings.ImportFileCreatedBy && this._columnMappingSettings.MetadataSettings.ImportFileModifiedBy)
                            {
                                metadataDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy |
                                    XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                            }
                            else
                            {
                                // Traced: with ImportFileCreatedBy false, the else path picks
                                // UpdateLastModifiedBy whatever ImportFileModifiedBy holds.
                                if (this._columnMappingSettings.MetadataSettings.ImportFileCreatedBy)
                                {
                                    metadataDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateCreatedBy;
                                }
                                else
                                {
                                    metadataDetails.SystemUserUpdateType = XPlicaListManagement12.SPSystemUserUpdateType.UpdateLastModifiedBy;
                                }
                            }

                            // Both ids are copied whatever the selected user bits are;
                            // SystemUserUpdateType is what limits which of them is applied.
                            metadataDetails.CreatedBy = this._fileCreatedById;
                            metadataDetails.ModifiedBy = this._fileModifiedById;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Flags ORed in before the exception are cleared, so a partly built object is
                // handed back but asks for no update.
                metadataDetails.UpdateType = XPlicaListManagement12.SPMetadataUpdateType.UpdateNone;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.XplicaSharePoint.Exporting.ProcessManagement.ExportRunner.PrepareSystemFieldsUpdateDetails(FileItem item)", "Level 3 Error - Metadata Error at Export", new object[] { "Unable to prepare system field update information (ErrorMessage):", ex.Message });
            }
            // On success or after a caught exception alike, the same instance is returned and the
            // caller decides from UpdateType.
            return metadataDetails;
        }

        /// <summary>
        /// Set metadata values
        /// </summary>
        /// <param name="file">file</param>
        /// <returns>true - success, false - failed</returns>
        private bool PersistMetadata(DocumentItem file)
        {
            // Stays true unless a step below fails; on servers outside the SP14 family nothing
            // runs and true is returned.
            bool result = true;
            // The whole check-out and metadata cycle applies only to the SP14 version family.
            if (this._destinationList.GetParentWeb().GetServerInfo().GetVersionFamily() == SPVersionFamily.SP14)
            {
                // The full cycle runs when an overwrite needs a check-in or the list itself
                // requires check-out. Otherwise only a pending check-out is ended, in the else
                // branch.
                if (this._doesOverwriteCheckInRequire || this._destinationList.IsCheckOutRequired())
                {
                    // True means this method does the check-out itself and must therefore undo it
                    // on failure. It turns false when the file was already checked out by an
                    // earlier step.
                    bool annotatingFileUponUnableToSetMetadata = true;
                    // Snapshot of the shared _action* fields. The finally block below writes them
                    // back so that the helpers called here do not change what the caller reports.
                    int assumedActionResult = this._actionResult;
                    string assumedActionRemarks = this._actionRemarks;
                    string assumedActionStatus = this._actionStatus;
                    try
                    {
                        // CheckOut's result becomes the method's result; since result is never set
                        // back to true, a failed check-out makes the method return false even if
                        // later steps run.
                        if (!file.IsCheckedOut)
                        {
                            assumedActionRemarks = this._actionRemarks;
                            result = this.CheckOut(file);
                            // Puts back the remarks text so that whatever CheckOut wrote into
                            // _actionRemarks does not replace the file's existing remarks.
                            this._actionRemarks = assumedActionRemarks;
                            file.ResetStatus();
                        }
                        else
                        {
                            // A file that was already checked out is left checked out on failure,
                            // because this method did not take the lock.
                            annotatingFileUponUnableToSetMetadata = false;
                        }
                    }
                    catch (Exception fex)
                    {
                        // A check-out exception only marks failure and is logged. The block below
                        // still runs if the file reports itself checked out.
                        result = false;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("EndFileVersioning(FileItem file)", "High Level Error - Metadata Error at Export", fex.Message);
                    }

                    // Gated on the file's actual state rather than on result, so metadata is
                    // written whenever a check-out is in place.
                    if (file.IsCheckedOut)
                    {
                        try
                        {
                            string destinationFileVersion = string.Empty;
                            string destinationFileMetadataVersion = string.Empty;
                            // Starts true so that when UpdateMetadataValues fails, the check-in
                            // failure block below is skipped and the file is not undone and
                            // annotated twice.
                            bool overwriteCheckinSuccess = true;

                            // Taken again after the check-out, so the finally block restores the
                            // state as it stood just before the metadata write.
                            assumedActionResult = this._actionResult;
                            assumedActionStatus = this._actionStatus;
                            assumedActionRemarks = this._actionRemarks;
                            // Writes the mapped metadata and returns, through the out parameters,
                            // the destination file version and metadata version reached.
                            if (this.UpdateMetadataValues(file, out destinationFileVersion, out destinationFileMetadataVersion))
                            {
                                // Taxonomy fields that could not be resolved on the first write
                                // get a second attempt using the raw names from the file's
                                // ObjectNames.
                                if (this._unresolvedTaxonomyFields.Count > 0)
                                {
                                    NameValueCollection fileObjectNames = file.ObjectNames;
                                    if (fileObjectNames != null && fileObjectNames.Count > 0)
                                    {
                                        // AllKeys is taken once so that each mapping is looked up
                                        // with Array.IndexOf instead of rereading the collection.
                                        string[] keys = fileObjectNames.AllKeys;
                                        foreach (TaxonomyFieldMapping taxonomyField in this._unresolvedTaxonomyFields)
                                        {
                                            if (Array.IndexOf(keys, taxonomyField.ColumnMapping) > -1)
                                            {
                                                // Only mappings whose ColumnMapping is a key in
                                                // ObjectNames are retried; the stored value is that
                                                // name with a leading ";".
                                                file.SetMetadataValue(taxonomyField.ColumnMapping, ";" + fileObjectNames[taxonomyField.ColumnMapping]);
                                            }
                                        }
                                    }
                                    // A failed second write is only logged. result and the
                                    // check-in decision below still follow the first write, which
                                    // succeeded.
                                    if (!this.UpdateMetadataValues(file, out destinationFileVersion, out destinationFileMetadataVersion))
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.XplicaSharePoint.Exporting.ProcessManagement.ExportRunner.PrepareSystemFieldsUpdateDetails(FileItem item)", "UpdateMetadataValues() - Metadata Persist", new object[] { "Failed when trying to add path element.", file.DestinationObjectIntraLink });
                                    }
                                }

                                // The comparison ignores case and uses the invariant culture. If
                                // the version after the write equals
                                // _actionDestinationFileVersion, versioning is ended; if it
                                // differs, an overwrite check-in is done.
                                if (String.Compare(this._actionDestinationFileVersion, destinationFileVersion, true, CultureInfo.InvariantCulture) == 0)
                                {
                                    overwriteCheckinSuccess = EndDocumentVersioning(file);
                                }
                                else
                                {
                                    overwriteCheckinSuccess = OverwriteCheckIn(file);
                                }
                            }
                            else
                            {
                                // The remarks left by the failed write are appended to
                                // _metadataErrorDescription, and the check-out is undone only if
                                // this method took it.
                                result = false;
                                this._metadataErrorDescription = AppendActionString(this._metadataErrorDescription, this._actionRemarks);
                                if (annotatingFileUponUnableToSetMetadata)
                                {
                                    UndoCheckOut(file);
                                }
                            }
                            // Reached after a failed EndDocumentVersioning or OverwriteCheckIn;
                            // the earlier failure branch leaves overwriteCheckinSuccess at true
                            // and skips this.
                            if (!overwriteCheckinSuccess)
                            {
                                result = false;
                                // When the file was already checked out on entry, a failed
                                // check-in sets result to false but appends no remarks and does
                                // not undo the check-out.
                                if (annotatingFileUponUnableToSetMetadata)
                                {
                                    this._metadataErrorDescription = AppendActionString(this._metadataErrorDescription, this._actionRemarks);
                                    UndoCheckOut(file);
                                }
                            }
                        }
                        catch (Exception cex)
                        {
                            result = false;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("EndFileVersioning(FileItem file)", "High Level Error - Metadata Error at Export", cex.Message);
                        }
                        finally
                        {
                            // Runs on success, on failure and on exception, so the _action* fields
                            // always end as they stood before the metadata write.
                            this._actionResult = assumedActionResult;
                            this._actionStatus = assumedActionStatus;
                            this._actionRemarks = assumedActionRemarks;
                            // The error flag is only ever raised here, never cleared. Any text
                            // collected in _metadataErrorDescription during this or an earlier
                            // call keeps it set.
                            this._isMetadataError = (this._isMetadataError || this._metadataErrorDescription != String.Empty);
                            file.ResetStatus();
                        }
                    }
                }
                else
                {
                    // Without a check-out requirement, a file still checked out from an earlier
                    // step is finished by EndDocumentVersioning, and that call's result is
                    // returned.
                    if (file.IsCheckedOut)
                    {
                        result = this.EndDocumentVersioning(file);
                        file.ResetStatus();
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Returns a display name for the item, or an empty string.
        /// </summary>
        private string GetItemName(FileItem item)
        {
            string itemName = string.Empty;
            // A non-empty display name is used unless it is "File", compared ignoring case. In
            // that case the result stays empty and the ObjectNames fallbacks below are not tried.
            if (!string.IsNullOrEmpty(item.GetDisplayName()))
            {
                if (!string.Equals(item.GetDisplayName(), "File", StringComparison.InvariantCultureIgnoreCase))
                {

                    itemName = item.GetDisplayName();
                }
            }
            else
            {
                try
                {
                    // Fallbacks are tried in order, and the first one found wins. ContentTag is
                    // used only when the parent list's template type is 108; otherwise
                    // LinkFilename, then LinkFilename2, then the DisplayName attribute.
                    if (item.GetParentList().GetTemplateType() == 108 && item.ObjectNames != null && item.ObjectNames.Contains("ContentTag"))
                    {
                        itemName = item.ObjectNames["ContentTag"].ToString();
                    }
                    else if (item.ObjectNames != null && item.ObjectNames.Contains("LinkFilename"))
                    {
                        itemName = item.ObjectNames["LinkFilename"].ToString();
                    }
                    else if (item.ObjectNames != null && item.ObjectNames.Contains("LinkFilename2"))
                    {
                        itemName = item.ObjectNames["LinkFilename2"].ToString();
                    }
                    else if (item.ObjectAttributes != null && item.ObjectAttributes.Contains("DisplayName"))
                    {
                        itemName = item.ObjectAttributes["DisplayName"].ToString();
                    }
                }
                catch (Exception ex)
                {
                    // Any exception, such as one thrown by GetParentList or GetTemplateType, is
                    // logged and leaves itemName empty instead of reaching the caller.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.XplicaSharePoint.Exporting.ProcessManagement.ExportRunner.PersistSharedSystemData(FileItem item)", "Level 1 Error - Metadata Persist - Invalid file name or invalid file url.", ex.Message);
                }
                finally
                {
                    item = null;
                }
            }
            return itemName;
        }

        /// <summary>
        /// Writes system fields for a document, either through _x64updater with a details object
        /// built here or through UpdateSystemData. No exception is caught, and every path returns
        /// true.
        /// </summary>
        private bool PersistSystemData(DocumentItem file)
        {
            bool result = true;

            // Only the direct CanUpdateSystemMetadata capability counts here; the CSOM capability
            // accepted by PrepareSystemFieldsUpdateDetails is not checked.
            if (this._x64updater != null && this._x64updater.CanUpdateSystemMetadata)
            {
                SPMetadataUpdateDetails metadataDetails = new SPMetadataUpdateDetails();
                // This builder passes IsFilePublishNeeded and leaves SuppressVersion unset, unlike
                // the other builders in this class.
                metadataDetails.IsFilePublishNeeded = this._isFilePublishNeeded;
                metadataDetails.UpdateType = SPMetadataUpdateType.UpdateNone;
                metadataDetails.AllowUnsafeUpdates = this._taskSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                if (this._destinationList.IsContentApprovalEnabled() &&
                        this._columnMappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.DoNotImport)
                {
                    metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
                    metadataDetails.ApprovalStatusType = this._contentApprovalStatus;
                    metadataDetails.Comment = this._contentApprovalStatusComment;
                }

                if (this._columnMappingSettings.MetadataSettings.ImportFileCreatedDate || this._columnMappingSettings.MetadataSettings.ImportFileModifiedDate)
                {
                    metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

                    if (this._columnMappingSettings.MetadataSettings.ImportFileCreatedDate == true)
                    {
                        metadataDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
                        if (this._fileTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            metadataDetails.CreatedKind = SPSystemDateTimeKind.Local;
                            metadataDetails.Created = this._fileTimeCreated;
                        }
                        else
                        {
                            metadataDetails.CreatedKind = SPSystemDateTimeKind.Utc;
                            metadataDetails.Created = this._fileTimeCreatedUtc;
                        }
                    }

                    if (this._columnMappingSettings.MetadataSettings.ImportFileModifiedDate == true)
                    {
                        metadataDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
                        if (this._fileTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            metadataDetails.ModifiedKind = SPSystemDateTimeKind.Local;
                            metadataDetails.Modified = this._fileTimeLastModified;
                        }
                        else
                        {
                            metadataDetails.ModifiedKind = SPSystemDateTimeKind.Utc;
                            metadataDetails.Modified = this._fileTimeLastModifiedUtc;
                        }
                    }
                }

                // Users are handled differently from the other builders: each id is checked on its
                // own against both "0" and "-1", the bits are ORed, the flag is
                // PersistSystemUsers, and the ImportFile*By settings are not consulted.
                if (this._fileModifiedById != "0" && this._fileModifiedById != "-1")
                {
                    metadataDetails.UpdateType |= SPMetadataUpdateType.PersistSystemUsers;
                    metadataDetails.SystemUserUpdateType |= SPSystemUserUpdateType.UpdateLastModifiedBy;
                    metadataDetails.ModifiedBy = this._fileModifiedById;
                }

                // Traced: with _fileModifiedById "-1" and _fileCreatedById "12", only
                // UpdateCreatedBy is set and only CreatedBy is filled.
                if (this._fileCreatedById != "0" && this._fileCreatedById != "-1")
                {
                    metadataDetails.UpdateType |= SPMetadataUpdateType.PersistSystemUsers;
                    metadataDetails.SystemUserUpdateType |= SPSystemUserUpdateType.UpdateCreatedBy;
                    metadataDetails.CreatedBy = this._fileCreatedById;
                }

                // If nothing was requested, neither the updater nor UpdateSystemData is called.
                if (metadataDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
                {
                    // Template type 119 lists, and approved items on content-approval lists from
                    // the SP16 family on, go through UpdateSystemData with publishing switched on.
                    // In that branch the details object is used only for the checks above.
                    if (this._destinationList.GetTemplateType() == 119 ||
                    (this._destinationList.IsContentApprovalEnabled()
                    && metadataDetails.ApprovalStatusType == SPContentApprovalStatusType.Approved
                    && this._destinationList.GetParentWeb().GetServerInfo().GetVersionFamily() >= SPVersionFamily.SP16))
                    {
                        // InitPublish gives the current publish setting. It is kept so that the
                        // setting can be put back after the update.
                        bool publishEnabled = this._destinationList.GetParentWeb().RequestManager.InitPublish();

                        if (!publishEnabled)
                        {
                            // Publishing is switched on only if it was off, so an already enabled
                            // setting is left as it was.
                            this._destinationList.GetParentWeb().RequestManager.SetPublish(true);
                        }

                        UpdateSystemData(file);

                        // Writes back the value read before, so the request manager leaves this
                        // call in the state it had on entry.
                        this._destinationList.GetParentWeb().RequestManager.SetPublish(publishEnabled);
                    }
                    else
                    {
                        // Every other case sends the built details to the updater, addressed by
                        // the file's DestinationObjectIntraLink.
                        this._x64updater.UpdateSystemMetadata(file.DestinationObjectIntraLink, metadataDetails);
                    }
                }
            }
            else
            {
                // With no usable updater, UpdateSystemData is called without checking any import
                // flag or CanUpdateSystemData.
                UpdateSystemData(file);
            }
            return result;
        }

        /// <summary>
        /// Returns the text between the first "&gt;" and the first "&lt;/" that follows it, or an
        /// empty string when either marker is missing.
        /// </summary>
        private string GetStrBetweenTags(string value)
        {
            if (value.Contains(">") && value.Contains("</"))
            {
                // Traced: for "<b>abc</b>" the first ">" is at index 2, so startIndex is 3 and the
                // rest is "abc</b>".
                int startIndex = value.IndexOf(">") + ">".Length;
                string newString = value.Substring(startIndex);
                // Continuing the trace, "</" is at index 3 of "abc</b>", so the result is "abc".
                // Only the first pair of markers is used.
                return newString.Substring(0, newString.IndexOf("</"));
            }
            else
            {
                // Returned when the value lacks ">" or "</", so callers get an empty string rather
                // than an exception for such input.
                return "";
            }


        }

        /// <summary>
        /// Saves the list item type source system data.
        /// </summary>
        /// <param name="file">File Item type source.</param>
        /// <param name="isItem">if set to <c>true</c> [is item].</param>
        /// <param name="isDiscussion">if set to <c>true</c> [is discussion].</param>
        /// <returns>Returns true for success.</returns>
        private bool PersistSystemData(FileItem file, bool isItem = false, bool isDiscussion = false)
        {
            // Stays true unless an exception is caught below; an exception, not a return value, is
            // the only way this method reports failure.
            bool result = true;

            // The whole method is wrapped in one try, so a failure while building or sending the
            // details, or in the fallback, is logged rather than passed on.
            try
            {
                // The updater path is taken for servers below the SP15 family when the updater
                // exists and can update system metadata, and for every discussion, whatever the
                // version and updater state.
                if ((this._x64updater != null && this._x64updater.CanUpdateSystemMetadata && this._destinationWeb.GetServerInfo().GetVersionFamily() < SPVersionFamily.SP15) || isDiscussion)
                {
                    SPMetadataUpdateDetails metadataDetails = new SPMetadataUpdateDetails();
                    metadataDetails.UpdateType = SPMetadataUpdateType.UpdateNone;
                    // Forced to true here, unlike PrepareSystemFieldsUpdateDetails, which takes
                    // _versionSuppressRequired.
                    metadataDetails.SuppressVersion = true;
                    metadataDetails.AllowUnsafeUpdates = this._taskSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                    if (this._destinationList.IsContentApprovalEnabled() &&
                        this._columnMappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.DoNotImport)
                    {
                        metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
                        metadataDetails.ApprovalStatusType = this._contentApprovalStatus;
                        metadataDetails.Comment = this._contentApprovalStatusComment;
                    }

                    if (this._columnMappingSettings.MetadataSettings.ImportFileCreatedDate || this._columnMappingSettings.MetadataSettings.ImportFileModifiedDate)
                    {
                        metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

                        if (this._columnMappingSettings.MetadataSettings.ImportFileCreatedDate == true)
                        {
                            metadataDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
                            if (this._fileTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                metadataDetails.CreatedKind = SPSystemDateTimeKind.Local;
                                metadataDetails.Created = this._fileTimeCreated;
                            }
                            else
                            {
                                metadataDetails.CreatedKind = SPSystemDateTimeKind.Utc;
                                metadataDetails.Created = this._fileTimeCreatedUtc;
                            }
                        }


                        if (this._columnMappingSettings.MetadataSettings.ImportFileModifiedDate == true)
                        {
                            metadataDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
                            if (this._fileTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                metadataDetails.ModifiedKind = SPSystemDateTimeKind.Local;
                                metadataDetails.Modified = this._fileTimeLastModified;
                            }
                            else
                            {
                                metadataDetails.ModifiedKind = SPSystemDateTimeKind.Utc;
                                metadataDetails.Modified = this._fileTimeLastModifiedUtc;
                            }
                        }
                    }

                    // The discussion last-updated date is added to SystemDateUpdateType and also
                    // sets UpdateSystemDates, so it is applied even when it is the only date
                    // requested.
                    if (this._columnMappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate == true)
                    {
                        metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;
                        metadataDetails.SystemDateUpdateType |= SPSystemDateUpdateType.DiscussionLastUpdated;
                        // The DateTime.MinValue rule from the file dates applies here too: an
                        // unset UTC value falls back to _discussionLastUpdatedTime with kind
                        // Local.
                        if (this._discussionLastUpdatedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            metadataDetails.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Local;
                            metadataDetails.DiscussionLastUpdated = this._discussionLastUpdatedTime;
                        }
                        else
                        {
                            metadataDetails.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Utc;
                            metadataDetails.DiscussionLastUpdated = this._discussionLastUpdatedUtc;
                        }
                    }

                    // As in PrepareSystemFieldsUpdateDetails, the user flag is raised when either
                    // id is not "0", and the bits are assigned rather than ORed.
                    if (this._fileCreatedById != "0" ||
                        this._fileModifiedById != "0")
                    {
                        metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;

                        if (this._columnMappingSettings.MetadataSettings.ImportFileCreatedBy && this._columnMappingSettings.MetadataSettings.ImportFileModifiedBy)
                        {
                            metadataDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy |
                                SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        else
                        {
                            if (this._columnMappingSettings.MetadataSettings.ImportFileCreatedBy)
                            {
                                metadataDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                            }
                            else
                            {
                                metadataDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                            }
                        }


                        // Both ids are always copied once the user flag is set;
                        // SystemUserUpdateType decides which are applied.
                        metadataDetails.CreatedBy = this._fileCreatedById;
                        metadataDetails.ModifiedBy = this._fileModifiedById;
                    }
                    // The list-item call is made only when at least one flag was set, so a details
                    // object still at UpdateNone is never sent.
                    if (metadataDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
                    {
                        this._x64updater.UpdateSystemMetadataForListItem(file, metadataDetails);
                    }
                }
                else if (file.GetParentWeb().CanUpdateSystemData())
                {
                    // When the updater path is not taken, UpdateSystemData runs only if the parent
                    // web allows system-data updates. Its false argument selects the non-folder
                    // form, matching the true passed by the folder overload.
                    UpdateSystemData(file, false);
                }
            }
            catch (Exception ex)
            {
                // Logged under the same source text as PrepareSystemFieldsUpdateDetails, and
                // reported to the caller as false.
                result = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Pelvera.XplicaSharePoint.Exporting.ProcessManagement.ExportRunner.PrepareSystemFieldsUpdateDetails(FileItem item)", "Level 3 Error - Metadata Error at Export", new object[] { "Unable to prepare system field update information (ErrorMessage):", ex.Message });
            }
            return result;
        }

        /// <summary>
        /// Saves the folder type source system data.
        /// </summary>
        /// <param name="file">FileItem type source.</param>
        /// <param name="isFolderItem">if set to <c>true</c> [is folder item].</param>
        private bool PersistSystemData(FileItem file, bool isFolderItem)
        {
            // Never changed below, so this overload always returns true, including when
            // isFolderItem is false and nothing is done. A call with a FileItem and one bool binds
            // here, because C# prefers the overload that needs no default arguments.
            bool result = true;

            if (isFolderItem)
            {
                // Same version gate as the list-item overload, below the SP15 family, but without
                // the discussion override.
                if (this._x64updater != null && this._x64updater.CanUpdateSystemMetadata && this._destinationList.GetParentWeb().GetServerInfo().GetVersionFamily() < SPVersionFamily.SP15)
                {
                    SPMetadataUpdateDetails metadataDetails = new SPMetadataUpdateDetails();

                    metadataDetails.UpdateType = SPMetadataUpdateType.UpdateNone;
                    // IsFolder marks the request for a folder. The folder's own fields are used
                    // throughout: _folderTime*, _folder*ById and the ImportFolder* settings.
                    metadataDetails.IsFolder = true;
                    metadataDetails.SuppressVersion = true;
                    metadataDetails.AllowUnsafeUpdates = this._taskSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                    // The folder approval setting FolderContentApprovalStatus is checked here in
                    // place of the file one; the status and comment values are the same shared
                    // fields.
                    if (this._destinationList.IsContentApprovalEnabled() &&
                        this._columnMappingSettings.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.DoNotImport)
                    {
                        metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
                        metadataDetails.ApprovalStatusType = this._contentApprovalStatus;
                        metadataDetails.Comment = this._contentApprovalStatusComment;
                    }

                    // As in the list-item builder, the discussion last-updated setting alone is
                    // enough to set UpdateSystemDates here.
                    if (this._columnMappingSettings.MetadataSettings.ImportFolderCreatedDate || this._columnMappingSettings.MetadataSettings.ImportFolderModifiedDate
                        || this._columnMappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate == true)
                    {
                        metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

                        if (this._columnMappingSettings.MetadataSettings.ImportFolderCreatedDate)
                        {
                            metadataDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
                            // The same fallback rule applies to folder times: a UTC value equal to
                            // DateTime.MinValue sends the local _folderTimeCreated with kind
                            // Local.
                            if (this._folderTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                metadataDetails.CreatedKind = SPSystemDateTimeKind.Local;
                                metadataDetails.Created = this._folderTimeCreated;
                            }
                            else
                            {
                                metadataDetails.CreatedKind = SPSystemDateTimeKind.Utc;
                                metadataDetails.Created = this._folderTimeCreatedUtc;
                            }
                        }

                        if (this._columnMappingSettings.MetadataSettings.ImportFolderModifiedDate)
                        {
                            metadataDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
                            if (this._folderTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                metadataDetails.ModifiedKind = SPSystemDateTimeKind.Local;
                                metadataDetails.Modified = this._folderTimeLastModified;
                            }
                            else
                            {
                                metadataDetails.ModifiedKind = SPSystemDateTimeKind.Utc;
                                metadataDetails.Modified = this._folderTimeLastModifiedUtc;
                            }
                        }

                        // Only this bit is added here; the outer condition has already set
                        // UpdateSystemDates, so the discussion date alone is enough.
                        if (this._columnMappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate == true)
                        {
                            metadataDetails.SystemDateUpdateType |= SPSystemDateUpdateType.DiscussionLastUpdated;
                            if (this._discussionLastUpdatedUtc.CompareTo(DateTime.MinValue) == 0)
                            {
                                metadataDetails.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Local;
                                metadataDetails.DiscussionLastUpdated = this._discussionLastUpdatedTime;
                            }
                            else
                            {
                                metadataDetails.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Utc;
                                metadataDetails.DiscussionLastUpdated = this._discussionLastUpdatedUtc;
                            }
                        }
                    }

                    // Folder users follow the file rule in PrepareSystemFieldsUpdateDetails:
                    // either id not "0" raises the flag, and the bits are assigned rather than
                    // ORed.
                    if (this._folderCreatedById != "0" ||
                        this._folderModifiedById != "0")
                    {
                        metadataDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;

                        if (this._columnMappingSettings.MetadataSettings.ImportFolderCreatedBy && this._columnMappingSettings.MetadataSettings.ImportFolderModifiedBy)
                        {
                            metadataDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy |
                                SPSystemUserUpdateType.UpdateLastModifiedBy;
                        }
                        else
                        {
                            if (this._columnMappingSettings.MetadataSettings.ImportFolderCreatedBy)
                            {
                                metadataDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                            }
                            else
                            {
                                metadataDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                            }
                        }


                        // Both folder ids are copied whatever the chosen bits are.
                        metadataDetails.CreatedBy = this._folderCreatedById;
                        metadataDetails.ModifiedBy = this._folderModifiedById;
                    }

                    // A folder with nothing requested triggers neither the publish branch nor the
                    // updater call.
                    if (metadataDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
                    {
                        // Matches the document overload's publish branch without its template-type
                        // 119 case: approved folders on content-approval lists from SP16 on go
                        // through UpdateSystemData with publishing on.
                        if (this._destinationList.IsContentApprovalEnabled()
                        && metadataDetails.ApprovalStatusType == SPContentApprovalStatusType.Approved
                        && this._destinationList.GetParentWeb().GetServerInfo().GetVersionFamily() >= SPVersionFamily.SP16)
                        {
                            // The prior publish setting is read and then restored after
                            // UpdateSystemData, so the request manager leaves this call as it
                            // entered.
                            bool publishEnabled = this._destinationList.GetParentWeb().RequestManager.InitPublish();

                            if (!publishEnabled)
                            {
                                this._destinationList.GetParentWeb().RequestManager.SetPublish(true);
                            }

                            UpdateSystemData(file, true);

                            this._destinationList.GetParentWeb().RequestManager.SetPublish(publishEnabled);
                        }
                        else
                        {
                            // All other folder updates go to the updater as a list item, with
                            // IsFolder set in the details.
                            this._x64updater.UpdateSystemMetadataForListItem(file, metadataDetails);
                        }
                    }
                }
                else if (file.GetParentWeb().CanUpdateSystemData())
                {
                    // Fallback for servers from SP15 on, or without a capable updater. It runs
                    // only when the parent web allows system-data updates, and passes true for the
                    // folder form.
                    UpdateSystemData(file, true);
                }
            }
            // Also returned unchanged when isFolderItem is false, since nothing runs in that case.
            return result;
        }
    }
}
