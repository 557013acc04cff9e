/*
 * Turns per-item settings and values into SharePoint system-metadata update requests for files and
 * folders. GetApprovalStatus parses approval text into the shared spFileApprovalStatusType field,
 * which every builder later copies, so it has to run before them for the parsed status to be sent.
 * The builders combine approval, system-date and system-user flags into one
 * SPMetadataUpdateDetails. They send it through sharePoint_13 only when that client exists and
 * reports IsSP2010Plus. The column-fragment methods return bracketed column names mainly when that
 * path is unavailable, so a value takes one route or the other. The two pattern methods fill
 * placeholders in file and folder names.
 */
using System;
using System.Data.OleDb;
using System.Linq;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Controls;
using Pelvera.SharePoint.Remoting;
using ListItemCollection = Microsoft.SharePoint.Client.ListItemCollection;
using SPFieldLookupValue = Microsoft.SharePoint.Client.FieldLookupValue;
using SPFieldLookupValueCollection = Microsoft.SharePoint.Client.FieldLookupValue;

namespace Pelvera.DocKIT.AllList.Updating.DocKITListManagement12
{
    public partial class DocKITListManagement12 : DocKITListManagementBase, IDocKITListManagement
    {
        /// <summary>
        /// Returns an empty string when approvalString is null or matches a known label, and a
        /// formatted error naming the value otherwise. In every case it leaves
        /// spFileApprovalStatusType set for the builders that follow.
        /// </summary>
        private string GetApprovalStatus(string approvalString, bool hasPublishPermission)
        {
            string errorString = "";
            try
            {
                // The default is reset on every call, so a status from the previous item never
                // carries over.
                spFileApprovalStatusType = SPContentApprovalStatusType.Pending;

                // Without publish permission on a container with minor versions, the default
                // becomes Draft. A recognised label below still overrides it.
                if ((!hasPublishPermission) && (processingContainer.IsMinorVersionEnabled()))
                    spFileApprovalStatusType = SPContentApprovalStatusType.Draft;

                // A null string is not an error: the default chosen above is kept and an empty
                // string is returned.
                if (approvalString != null)
                {
                    // Each label is compared with the trimmed input, ignoring case under the
                    // invariant culture, so surrounding spaces or different capitalisation still
                    // match. An unrecognised value keeps the default and only produces the error
                    // text.
                    if (String.Compare(LocalizedStrings.Content_Approval_Approved, approvalString.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        spFileApprovalStatusType = SPContentApprovalStatusType.Approved;
                    else if (String.Compare(LocalizedStrings.Content_Approval_Rejected, approvalString.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        spFileApprovalStatusType = SPContentApprovalStatusType.Denied;
                    else if (String.Compare(LocalizedStrings.Content_Approval_Pending, approvalString.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        spFileApprovalStatusType = SPContentApprovalStatusType.Pending;
                    else if (String.Compare(LocalizedStrings.Content_Approval_Draft, approvalString.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        spFileApprovalStatusType = SPContentApprovalStatusType.Draft;
                    else if (String.Compare(LocalizedStrings.Content_Approval_Scheduled, approvalString.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        spFileApprovalStatusType = SPContentApprovalStatusType.Scheduled;
                    else
                        errorString = string.Format(LocalizedStrings.InvalidApprovalSatus, approvalString);
                }
            }
            catch (Exception e)
            {
                // Exceptions are only logged. The caller then receives whatever error text was
                // set, normally empty, and cannot tell a failure from success.
                DocKITAListManagement12_License.ErrorLog.WriteToLog("DocKITListManagement12", "GetApprovalStatus", e.Message);
            }
            return errorString;
        }

        /// <summary>
        /// Update file's system dates (CreatedDate, ModifiedDate, CreatedByUser, ModifiedByUser, ContentApprovalStatus)
        /// </summary>
        /// <param name="spListItem"></param>
        private bool UpdateFileSystemMetadata(SPListItemInfo spListItem)
        {
            // update is never reassigned below, so this method returns true whether or not a
            // request was sent.
            bool update = true;

            // The request path needs a non-null client on an SP2010-plus server. Otherwise only a
            // container item takes the data-table branch at the end.
            if (sharePoint_13 != null && sharePoint_13.IsSP2010Plus)
            {
                SPMetadataUpdateDetails spMetadataUpdateDetails = new SPMetadataUpdateDetails();
                spMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateNone;//0
                // Starts with no flags; each section below ORs in its own flag, so the sections
                // are independent and can combine.
                spMetadataUpdateDetails.AllowUnsafeUpdates = MappingSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                // Approval is included only when the container has content approval on and the
                // file option is not DoNotUpdate. It carries spFileApprovalStatusType and
                // approvalComments as last set.
                if (processingContainer.IsContentApprovalEnabled() && (MappingSettings.Metadata.FileContentApprovalStatus) != ContentApprovalStatusOptions.DoNotUpdate)
                {
                    spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
                    spMetadataUpdateDetails.ApprovalStatusType = spFileApprovalStatusType;
                    spMetadataUpdateDetails.Comment = approvalComments;
                }
               // Either date import flag adds UpdateSystemDates, and each enabled flag then ORs
               // its own SystemDateUpdateType bit.
               if((MappingSettings.Metadata.ImportFileCreatedDate || MappingSettings.Metadata.ImportFileModifiedDate))
                {
                    spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

                    if (MappingSettings.Metadata.ImportFileCreatedDate)
                    {
                        spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
                        // MinValue means no imported text date, so the local fileCreatedDate is
                        // sent with Local kind. Any other value is sent as fileCreatedText with
                        // Utc kind.
                        if (fileCreatedText.CompareTo(DateTime.MinValue) == 0)
                        {
                            spMetadataUpdateDetails.CreatedKind = DateTimeKind.Local;
                            spMetadataUpdateDetails.Created = fileCreatedDate;
                        }
                        else
                        {
                            spMetadataUpdateDetails.CreatedKind = DateTimeKind.Utc;
                            spMetadataUpdateDetails.Created = fileCreatedText;
                        }
                    }
                    if (MappingSettings.Metadata.ImportFileModifiedDate)
                    {
                        spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
                        // Same sentinel rule for the modified date: fileModifiedText at MinValue
                        // selects fileModifiedDate as Local.
                        if (fileModifiedText.CompareTo(DateTime.MinValue) == 0)
                        {
                            spMetadataUpdateDetails.ModifiedKind = DateTimeKind.Local;
                            spMetadataUpdateDetails.Modified = fileModifiedDate;
                        }
                        else
                        {
                            spMetadataUpdateDetails.ModifiedKind = DateTimeKind.Utc;
                            spMetadataUpdateDetails.Modified = fileModifiedText;
                        }
                    }
                }

                if (userCreated != LocalizedStrings.UpdateNone || userModified != LocalizedStrings.UpdateNone)
                {
                    // This ORs in PersistSystemUsers, keeping any approval or date flags set
                    // above. The other builders in this file OR in UpdateSystemUsers.
                    spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.PersistSystemUsers;
                    // Both import flags select both user bits, and CreatedBy alone selects that
                    // bit. Every other case, including neither flag set, falls through to
                    // LastModifiedBy. Both user names are copied in every case.
                    if (MappingSettings.Metadata.ImportFileCreatedBy && MappingSettings.Metadata.ImportFileModifiedBy)
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                    else if (MappingSettings.Metadata.ImportFileCreatedBy)
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                    else
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;

                    spMetadataUpdateDetails.CreatedBy = userCreated;
                    spMetadataUpdateDetails.ModifiedBy = userModified;
                }

                // Nothing is sent when no section added a flag, for example with approval off, no
                // date flags and both users at UpdateNone.
                if (spMetadataUpdateDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
                {
                    // This request is sent by item Id through UpdateSPListMetadataEx1, whereas the
                    // silent variants pass the item itself.
                    sharePoint_13.UpdateSPListMetadataEx1(spListItem.Id, spMetadataUpdateDetails);
                }
            }
            else if (spListItem.IdentifyFileType().IsContainer())
            {
                // Without an SP2010-plus client, only container items have their system values
                // staged into a data table. Other items get nothing here.
                AddFileSystemMetadataToDataTable(spListItem);
            }

            return update;
        }

        /// <summary>
        /// Builds the same file request as UpdateFileSystemMetadata but returns it instead of
        /// sending it, and adds UpdateSystemUsers rather than PersistSystemUsers for users. Without
        /// an SP2010-plus client the returned object carries only UpdateNone plus the two option
        /// flags.
        /// </summary>
        private SPMetadataUpdateDetails GetSPMetadataUpdateDetailsForFile(SPListItem spListItem)
        {
            SPMetadataUpdateDetails spMetadataUpdateDetails = null;
            try
            {
                spMetadataUpdateDetails = new SPMetadataUpdateDetails();
                spMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateNone;//0
                // SuppressVersion follows the file option here, whereas the two silent methods
                // force it on.
                spMetadataUpdateDetails.SuppressVersion = MappingSettings.FileOptions.VersionSuppressRequired;
                spMetadataUpdateDetails.AllowUnsafeUpdates = MappingSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                if (sharePoint_13 != null && sharePoint_13.IsSP2010Plus)
                {

                    if (processingContainer.IsContentApprovalEnabled() && (MappingSettings.Metadata.FileContentApprovalStatus) != ContentApprovalStatusOptions.DoNotUpdate)
                    {
                        spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
                        spMetadataUpdateDetails.ApprovalStatusType = spFileApprovalStatusType;
                        spMetadataUpdateDetails.Comment = approvalComments;
                    }
                    if ((MappingSettings.Metadata.ImportFileCreatedDate || MappingSettings.Metadata.ImportFileModifiedDate))
                    {
                        spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

                        if (MappingSettings.Metadata.ImportFileCreatedDate)
                        {
                            spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
                            if (fileCreatedText.CompareTo(DateTime.MinValue) == 0)
                            {
                                spMetadataUpdateDetails.CreatedKind = DateTimeKind.Local;
                                spMetadataUpdateDetails.Created = fileCreatedDate;
                            }
                            else
                            {
                                spMetadataUpdateDetails.CreatedKind = DateTimeKind.Utc;
                                spMetadataUpdateDetails.Created = fileCreatedText;
                            }
                        }
                        if (MappingSettings.Metadata.ImportFileModifiedDate)
                        {
                            spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
                            if (fileModifiedText.CompareTo(DateTime.MinValue) == 0)
                            {
                                spMetadataUpdateDetails.ModifiedKind = DateTimeKind.Local;
                                spMetadataUpdateDetails.Modified = fileModifiedDate;
                            }
                            else
                            {
                                spMetadataUpdateDetails.ModifiedKind = DateTimeKind.Utc;
                                spMetadataUpdateDetails.Modified = fileModifiedText;
                            }
                        }
                    }

                    if (userCreated != LocalizedStrings.UpdateNone || userModified != LocalizedStrings.UpdateNone)
                    {
                        spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;

                        if (MappingSettings.Metadata.ImportFileCreatedBy && MappingSettings.Metadata.ImportFileModifiedBy)
                            spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                        else if (MappingSettings.Metadata.ImportFileCreatedBy)
                            spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                        else
                            spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;

                        spMetadataUpdateDetails.CreatedBy = userCreated;
                        spMetadataUpdateDetails.ModifiedBy = userModified;
                    }
                }
            }
            catch (Exception e)
            {
                // On any exception the request is reset to UpdateNone, so a caller that checks
                // UpdateType sends nothing.
                spMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateNone;//0
                DocKITAListManagement12_License.ErrorLog.WriteToLog("DocKITListManagement12", LocalizedStrings.GetSPMetadataUpdateDetailsForFileException, "GetSPMetadataUpdateDetailsForFile", e.Message);
            }
            return spMetadataUpdateDetails;
        }

        /// <summary>
        /// Builds and sends a file request without creating a new version. It returns the server
        /// call's result, true when nothing needed sending or no SP2010-plus client exists, and
        /// false when an exception was logged.
        /// </summary>
        private bool UpdateFileSystemMetadataSilently(SPListItem spListItem)
        {
            bool update = true;
            
            SPMetadataUpdateDetails spMetadataUpdateDetails = null;
            try
            {
                spMetadataUpdateDetails = new SPMetadataUpdateDetails();
                spMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateNone;//0
                // Always suppresses a new version, regardless of
                // MappingSettings.FileOptions.VersionSuppressRequired.
                spMetadataUpdateDetails.SuppressVersion = true;
                spMetadataUpdateDetails.AllowUnsafeUpdates = MappingSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;


                if (sharePoint_13 != null && sharePoint_13.IsSP2010Plus)
                {

                    if (processingContainer.IsContentApprovalEnabled() && (MappingSettings.Metadata.FileContentApprovalStatus) != ContentApprovalStatusOptions.DoNotUpdate)
                    {
                        spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
                        spMetadataUpdateDetails.ApprovalStatusType = spFileApprovalStatusType;
                        spMetadataUpdateDetails.Comment = approvalComments;
                    }
                    if ((MappingSettings.Metadata.ImportFileCreatedDate || MappingSettings.Metadata.ImportFileModifiedDate))
                    {
                        spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

                        if (MappingSettings.Metadata.ImportFileCreatedDate)
                        {
                            spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
                            if (fileCreatedText.CompareTo(DateTime.MinValue) == 0)
                            {
                                spMetadataUpdateDetails.CreatedKind = DateTimeKind.Local;
                                spMetadataUpdateDetails.Created = fileCreatedDate;
                            }
                            else
                            {
                                spMetadataUpdateDetails.CreatedKind = DateTimeKind.Utc;
                                spMetadataUpdateDetails.Created = fileCreatedText;
                            }
                        }
                        if (MappingSettings.Metadata.ImportFileModifiedDate)
                        {
                            spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
                            if (fileModifiedText.CompareTo(DateTime.MinValue) == 0)
                            {
                                spMetadataUpdateDetails.ModifiedKind = DateTimeKind.Local;
                                spMetadataUpdateDetails.Modified = fileModifiedDate;
                            }
                            else
                            {
                                spMetadataUpdateDetails.ModifiedKind = DateTimeKind.Utc;
                                spMetadataUpdateDetails.Modified = fileModifiedText;
                            }
                        }
                    }

                    // Same user rule as the other builders: with neither import flag set but a
                    // user present, only LastModifiedBy is requested.
                    if (userCreated != LocalizedStrings.UpdateNone || userModified != LocalizedStrings.UpdateNone)
                    {
                        spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;

                        if (MappingSettings.Metadata.ImportFileCreatedBy && MappingSettings.Metadata.ImportFileModifiedBy)
                            spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                        else if (MappingSettings.Metadata.ImportFileCreatedBy)
                            spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                        else
                            spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;

                        spMetadataUpdateDetails.CreatedBy = userCreated;
                        spMetadataUpdateDetails.ModifiedBy = userModified;
                    }
                    // Only a request with at least one flag reaches the server, so update stays
                    // true when there is nothing to change.
                    if (spMetadataUpdateDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
                    {
                        // Passes the item itself to UpdateSPListMetadataEx and reports its success
                        // directly.
                        update = sharePoint_13.UpdateSPListMetadataEx(spListItem, spMetadataUpdateDetails);
                    }
                }
            }
            catch (Exception e)
            {
                update = false;
                DocKITAListManagement12_License.ErrorLog.WriteToLog("DocKITListManagement12", LocalizedStrings.GetSPMetadataUpdateDetailsForFileException, "GetSPMetadataUpdateDetailsForFile", e.Message);
            }
            return update;
        }

        /// <summary>
        /// Folder form of the silent update. It reads the Folder import flags and the folder date
        /// and user fields, but approval still copies the shared spFileApprovalStatusType and
        /// approvalComments. It returns the server result, true when nothing is sent, and false on
        /// exception.
        /// </summary>
        private bool UpdateFolderSystemMetadataSilently(SPListItem spListItem)
        {
            bool update = true;

            SPMetadataUpdateDetails spMetadataUpdateDetails = null;
            try
            {
                spMetadataUpdateDetails = new SPMetadataUpdateDetails();
                spMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateNone;//0
                spMetadataUpdateDetails.SuppressVersion = true;
                spMetadataUpdateDetails.AllowUnsafeUpdates = MappingSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;


                if (sharePoint_13 != null && sharePoint_13.IsSP2010Plus)
                {

                    // Approval for folders is gated by FolderContentApprovalStatus instead of the
                    // file option.
                    if (processingContainer.IsContentApprovalEnabled() && (MappingSettings.Metadata.FolderContentApprovalStatus) != ContentApprovalStatusOptions.DoNotUpdate)
                    {
                        spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
                        spMetadataUpdateDetails.ApprovalStatusType = spFileApprovalStatusType;
                        spMetadataUpdateDetails.Comment = approvalComments;
                    }
                    if ((MappingSettings.Metadata.ImportFolderCreatedDate || MappingSettings.Metadata.ImportFolderModifiedDate))
                    {
                        spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

                        if (MappingSettings.Metadata.ImportFolderCreatedDate)
                        {
                            spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
                            // folderCreatedText at MinValue selects orgFolderCreatedDate with
                            // Local kind; any other value is sent with Utc kind.
                            if (folderCreatedText.CompareTo(DateTime.MinValue) == 0)
                            {
                                spMetadataUpdateDetails.CreatedKind = DateTimeKind.Local;
                                spMetadataUpdateDetails.Created = orgFolderCreatedDate;
                            }
                            else
                            {
                                spMetadataUpdateDetails.CreatedKind = DateTimeKind.Utc;
                                spMetadataUpdateDetails.Created = folderCreatedText;
                            }
                        }
                        if (MappingSettings.Metadata.ImportFolderModifiedDate)
                        {
                            spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
                            // The modified date follows the same rule: folderModifiedText at
                            // MinValue falls back to orgFolderModifiedDate as Local.
                            if (folderModifiedText.CompareTo(DateTime.MinValue) == 0)
                            {
                                spMetadataUpdateDetails.ModifiedKind = DateTimeKind.Local;
                                spMetadataUpdateDetails.Modified = orgFolderModifiedDate;
                            }
                            else
                            {
                                spMetadataUpdateDetails.ModifiedKind = DateTimeKind.Utc;
                                spMetadataUpdateDetails.Modified = folderModifiedText;
                            }
                        }
                    }

                    // Folder users are gated only on folderUserCreated and folderUserModified,
                    // independent of the file user fields.
                    if (folderUserCreated != LocalizedStrings.UpdateNone || folderUserModified != LocalizedStrings.UpdateNone)
                    {
                        spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;

                        if (MappingSettings.Metadata.ImportFolderCreatedBy && MappingSettings.Metadata.ImportFolderModifiedBy)
                            spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                        else if (MappingSettings.Metadata.ImportFolderCreatedBy)
                            spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                        else
                            spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;

                        spMetadataUpdateDetails.CreatedBy = folderUserCreated;
                        spMetadataUpdateDetails.ModifiedBy = folderUserModified;
                    }
                    if (spMetadataUpdateDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
                    {
                        update = sharePoint_13.UpdateSPListMetadataEx(spListItem, spMetadataUpdateDetails);
                    }
                }
            }
            catch (Exception e)
            {
                update = false;
                DocKITAListManagement12_License.ErrorLog.WriteToLog("DocKITListManagement12", LocalizedStrings.UpdateFolderSystemMetadataSilentlyException, "UpdateFolderSystemMetadataSilently", e.Message);
            }
            return update;
        }

        /// <summary>
        /// Folder update driven by a list object. It marks the request IsFolder, leaves
        /// SuppressVersion unset and sends by list Id. Without an SP2010-plus client it stages a
        /// container's values into a data table instead. It returns true in every path.
        /// </summary>
        private bool UpdateFolderSystemMetadataSilently(SPList spList)
        {
            bool update = true;

            if (sharePoint_13 != null && sharePoint_13.IsSP2010Plus)
            {
                SPMetadataUpdateDetails spMetadataUpdateDetails = new SPMetadataUpdateDetails();
                spMetadataUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateNone;//0
                spMetadataUpdateDetails.IsFolder = true;
                spMetadataUpdateDetails.AllowUnsafeUpdates = MappingSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                if (processingContainer.IsContentApprovalEnabled() && (MappingSettings.Metadata.FolderContentApprovalStatus) != ContentApprovalStatusOptions.DoNotUpdate)
                {
                    spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
                    spMetadataUpdateDetails.ApprovalStatusType = spFileApprovalStatusType;
                    spMetadataUpdateDetails.Comment = approvalComments;
                }
                if ((MappingSettings.Metadata.ImportFolderCreatedDate || MappingSettings.Metadata.ImportFolderModifiedDate))
                {
                    spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;

                    if (MappingSettings.Metadata.ImportFolderCreatedDate)
                    {
                        spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
                        if (folderCreatedText.CompareTo(DateTime.MinValue) == 0)
                        {
                            spMetadataUpdateDetails.CreatedKind = DateTimeKind.Local;
                            spMetadataUpdateDetails.Created = orgFolderCreatedDate;
                        }
                        else
                        {
                            spMetadataUpdateDetails.CreatedKind = DateTimeKind.Utc;
                            spMetadataUpdateDetails.Created = folderCreatedText;
                        }
                    }
                    if (MappingSettings.Metadata.ImportFolderModifiedDate)
                    {
                        spMetadataUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
                        if (folderModifiedText.CompareTo(DateTime.MinValue) == 0)
                        {
                            spMetadataUpdateDetails.ModifiedKind = DateTimeKind.Local;
                            spMetadataUpdateDetails.Modified = orgFolderModifiedDate;
                        }
                        else
                        {
                            spMetadataUpdateDetails.ModifiedKind = DateTimeKind.Utc;
                            spMetadataUpdateDetails.Modified = folderModifiedText;
                        }
                    }
                }

                if (folderUserCreated != LocalizedStrings.UpdateNone || folderUserModified != LocalizedStrings.UpdateNone)
                {
                    spMetadataUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;

                    if (MappingSettings.Metadata.ImportFolderCreatedBy && MappingSettings.Metadata.ImportFolderModifiedBy)
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                    else if (MappingSettings.Metadata.ImportFolderCreatedBy)
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                    else
                        spMetadataUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;

                    spMetadataUpdateDetails.CreatedBy = folderUserCreated;
                    spMetadataUpdateDetails.ModifiedBy = folderUserModified;
                }
                if (spMetadataUpdateDetails.UpdateType != SPMetadataUpdateType.UpdateNone)
                {
                    // Sent through UpdateSPListMetadataExEx using spList.Id; its result is not
                    // captured.
                    sharePoint_13.UpdateSPListMetadataExEx(spList.Id, spMetadataUpdateDetails);
                }
            }
            else if (spList.IdentifyFileType().IsContainer())
            {
                AddFolderSystemMetadataToDataTable(spList);
            }

            return update;
        }

        /// <summary>
        /// Returns extra bracketed date column names for the case where dates cannot go through the
        /// SP2010-plus request. The local createdDate hides the field of the same name, so the
        /// field stays unchanged. Example: both file date flags on and no client give CreatedOn,
        /// ModifiedOn and Modified, each as ",[name]", in that order.
        /// </summary>
        private string GetFileSpecificMetadataUpdateColumns(bool isFile)
        {
            string createdDate = "";
            if (isFile)
            {
                // A date flag alone is not enough: with a non-null SP2010-plus client this branch
                // adds nothing, because the request builders carry the dates instead.
                if ((MappingSettings.Metadata.ImportFileCreatedDate || MappingSettings.Metadata.ImportFileModifiedDate) && (sharePoint_13 == null || !sharePoint_13.IsSP2010Plus))
                {
                    if (MappingSettings.Metadata.ImportFileCreatedDate)
                        createdDate = ",[" + LocalizedStrings.UpdateColumn_CreatedOn + "]";
                    if (MappingSettings.Metadata.ImportFileModifiedDate)
                        createdDate += ((createdDate == "") ? ",[" + LocalizedStrings.UpdateColumn_ModifiedOn + "]" : ",[" + LocalizedStrings.UpdateColumn_ModifiedOn + "]");

                    // Modified is appended whenever this branch runs. For example, only the
                    // modified flag gives ModifiedOn followed by Modified.
                    createdDate += ",[" + LocalizedStrings.UpdateColumn_Modified + "]";
                }
            }
            else
            {
                if ((MappingSettings.Metadata.ImportFolderCreatedDate || MappingSettings.Metadata.ImportFolderModifiedDate) && (sharePoint_13 == null || !sharePoint_13.IsSP2010Plus))
                {
                    if (MappingSettings.Metadata.ImportFolderCreatedDate)
                        createdDate = ",[" + LocalizedStrings.UpdateColumn_CreatedOn + "]";
                    if (MappingSettings.Metadata.ImportFolderModifiedDate)
                        createdDate += ((createdDate == "") ? ",[" + LocalizedStrings.UpdateColumn_ModifiedOn + "]" : ",[" + LocalizedStrings.UpdateColumn_ModifiedOn + "]");

                    createdDate += ",[" + LocalizedStrings.UpdateColumn_Modified + "]";
                }
            }
            // Processing a container clears whatever was built, so containers never receive these
            // columns.
            if (processingContainer.IdentifyFileType().IsContainer())
                createdDate = "";
            return createdDate;
        }

        /// <summary>
        /// User counterpart of GetFileSpecificMetadataUpdateColumns, following the same client
        /// condition and order. Both user flags and no client give CreatedBy, ModifiedBy and then
        /// Modified. The local createdBy hides the field of the same name.
        /// </summary>
        private string GetFileSpecificMetadataUpdateColumnsCreatedBy(bool isFile)
        {
            string createdBy = "";
            if (isFile)
            {
                if ((MappingSettings.Metadata.ImportFileCreatedBy || MappingSettings.Metadata.ImportFileModifiedBy) && (sharePoint_13 == null || !sharePoint_13.IsSP2010Plus))
                {
                    if (MappingSettings.Metadata.ImportFileCreatedBy)
                        createdBy = ",[" + LocalizedStrings.UpdateColumn_CreatedBy + "]";
                    if (MappingSettings.Metadata.ImportFileModifiedBy)
                        createdBy += ((createdBy == "") ? ",[" + LocalizedStrings.UpdateColumn_ModifiedBy + "]" : ",[" + LocalizedStrings.UpdateColumn_ModifiedBy + "]");

                    createdBy += ",[" + LocalizedStrings.UpdateColumn_Modified + "]";
                }
            }
            else
            {
                if ((MappingSettings.Metadata.ImportFolderCreatedBy || MappingSettings.Metadata.ImportFolderModifiedBy) && (sharePoint_13 == null || !sharePoint_13.IsSP2010Plus))
                {
                    if (MappingSettings.Metadata.ImportFolderCreatedBy)
                        createdBy = ",[" + LocalizedStrings.UpdateColumn_CreatedBy + "]";
                    if (MappingSettings.Metadata.ImportFolderModifiedBy)
                        createdBy += ((createdBy == "") ? ",[" + LocalizedStrings.UpdateColumn_ModifiedBy + "]" : ",[" + LocalizedStrings.UpdateColumn_ModifiedBy + "]");

                    createdBy += ",[" + LocalizedStrings.UpdateColumn_Modified + "]";
                }
            }
            // As with the date columns, a container always gets an empty result here.
            if (processingContainer.IdentifyFileType().IsContainer())
                createdBy = "";
            return createdBy;
        }

        /// <summary>
        /// Returns the approval-status column name when the option is not DoNotUpdate and the
        /// request path cannot carry it, because approval is off on the container or there is no
        /// SP2010-plus client. The local approvalStatus hides the field of the same name.
        /// </summary>
        private string GetFileSpecificApprovalStatusRestriction(bool isFile)
        {
            string approvalStatus = "";
            if (isFile)
            {
                // With approval off on the container the column is added even when an SP2010-plus
                // client exists, since the request builders send approval only when approval is
                // on.
                if (((MappingSettings.Metadata.FileContentApprovalStatus) != ContentApprovalStatusOptions.DoNotUpdate) && (!processingContainer.IsContentApprovalEnabled() || sharePoint_13 == null || !sharePoint_13.IsSP2010Plus))
                    approvalStatus = ",[" + LocalizedStrings.UpdateColumn_ContentApprovalStatus + "]";
            }
            else
            {
                if (((MappingSettings.Metadata.FolderContentApprovalStatus) != ContentApprovalStatusOptions.DoNotUpdate) && (!processingContainer.IsContentApprovalEnabled() || sharePoint_13 == null || !sharePoint_13.IsSP2010Plus))
                    approvalStatus = ",[" + LocalizedStrings.UpdateColumn_ContentApprovalStatus + "]";
            }
            // Only a container with approval enabled is cleared. A container with approval off
            // keeps the column, unlike the date and user methods, which clear for every container.
            if (processingContainer.IdentifyFileType().IsContainer() && processingContainer.IsContentApprovalEnabled())
                approvalStatus = "";
            return approvalStatus;
        }
        /// <summary>
        /// Fills the FileType and original-file-type placeholders of a file-name pattern from
        /// fileFormatType and originalFileType. Any exception, including a null source, is logged
        /// and yields an empty string.
        /// </summary>
        private string ApplyPatternOnFileName(string source, bool withProperties)
        {
            string result = string.Empty;
            string filetype = originalFileType;
            try
            {
                result = source;
                if (withProperties)
                {
                    // Rewriting PatternVersionNumber in the pattern first means text inserted by
                    // the later replacements is not rewritten by it.
                    result = result.Replace(LocalizedStrings.PatternVersionNumber, LocalizedStrings.PatternFileTypeWithoutDot);
                    result = result.Replace(LocalizedStrings.FileType, fileFormatType);

                    // An original type that already contains PatternFileTypeWithoutDot is inserted
                    // unchanged. Otherwise its PatternVersionNumber occurrences are rewritten
                    // first, matching what was done to the pattern.
                    if (filetype.Contains(LocalizedStrings.PatternFileTypeWithoutDot))
                        result = result.Replace(LocalizedStrings.PatternOriginalFileType, filetype);
                    else
                        result = result.Replace(LocalizedStrings.PatternOriginalFileType, filetype.Replace(LocalizedStrings.PatternVersionNumber, LocalizedStrings.PatternFileTypeWithoutDot));
                }
                else
                {
                    // Without properties, FileType is replaced before the original type is
                    // inserted, so a FileType token inside originalFileType survives in the
                    // result.
                    result = result.Replace(LocalizedStrings.FileType, fileFormatType);
                    result = result.Replace(LocalizedStrings.PatternOriginalFileType, filetype);
                }
            }
            catch (Exception Xe)
            {
                result = "";
                DocKITAListManagement12_License.ErrorLog.WriteToLog(LocalizedStrings.ApplyPatternOnFileName, LocalizedStrings.ApplyPatternOnFileNameException, Xe.Message);
            }
            return result;
        }
        /// <summary>
        /// Folder version of ApplyPatternOnFileName. It also fills the random-string placeholder
        /// from folderNamehashString and the date placeholder from DateTime.Now.ToString(). Errors
        /// give an empty string.
        /// </summary>
        private string ApplyPatternOnFolderName(string source, bool withProperties)
        {
            string result = string.Empty;
            string filetype = originalFileType;
            try
            {
                result = source;
                if (withProperties)
                {
                    result = result.Replace(LocalizedStrings.PatternVersionNumber, LocalizedStrings.PatternFileTypeWithoutDot);
                    // These values are inserted after the version rewrite, so they are not altered
                    // by it. The date text follows the current culture's format and may contain
                    // characters such as '/' or ':'.
                    result = result.Replace(LocalizedStrings.RandomStringInFolderName, folderNamehashString);
                    result = result.Replace(LocalizedStrings.CurrentDateInFolderName, DateTime.Now.ToString());
                    result = result.Replace(LocalizedStrings.FileType, fileFormatType);

                    if (filetype.Contains(LocalizedStrings.PatternFileTypeWithoutDot))
                        result = result.Replace(LocalizedStrings.PatternOriginalFileType, filetype);
                    else
                        result = result.Replace(LocalizedStrings.PatternOriginalFileType, filetype.Replace(LocalizedStrings.PatternVersionNumber, LocalizedStrings.PatternFileTypeWithoutDot));
                }
                else
                {
                    result = result.Replace(LocalizedStrings.RandomStringInFolderName, folderNamehashString);
                    result = result.Replace(LocalizedStrings.CurrentDateInFolderName, DateTime.Now.ToString());
                    // Here the original type is inserted before FileType is replaced, so a
                    // FileType token inside originalFileType is also replaced by fileFormatType.
                    // This is the reverse of the file-name method's order.
                    result = result.Replace(LocalizedStrings.PatternOriginalFileType, filetype);
                    result = result.Replace(LocalizedStrings.FileType, fileFormatType);
                }
            }
            catch (Exception Xf)
            {
                result = "";
                DocKITAListManagement12_License.ErrorLog.WriteToLog(LocalizedStrings.ApplyPatternOnFileName, LocalizedStrings.ApplyPatternOnFolderNameException, Xf.Message);
            }
            return result;
        }
    }
}
