/*
 * Exposes an ASMX SOAP service inside SharePoint that lets a client rewrite system metadata on
 * documents, folders and list items: created and modified dates, author and editor, and approval
 * status. It can also set field values from XML, add or remove attachments, force an overwrite
 * check-in, and read audience and Business Data Catalog details. A client first calls Verify with
 * a service header and gets back a GUID ticket whose even bytes carry a fixed ASCII pattern, which
 * VerifyServiceTicket later reads back. The update methods that call VerifyUpdaterHeader also need
 * the ticket, a parity string and a request token whose op code equals the requested
 * SPMetadataUpdateType flags. GetADsPath and GetGlobalAudiences check a fetcher header the same
 * way, and most failures reach the client as a SoapException with a client fault code.
 */
using System;
using System.Collections;
using System.Web;
using System.Web.Services;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Utilities;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;
using Microsoft.Office.Server.Audience;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.Office.Server.ApplicationRegistry.MetadataModel;
using Microsoft.Office.Server.ApplicationRegistry.Runtime;
using Microsoft.Office.Server.ApplicationRegistry.Infrastructure;
using System.Web.Services.Protocols;
using System.Text;
using Pelvera.Dockit.Services14;

namespace Pelvera.DocKIT.Services
{
    /// <summary>
    /// ASMX creates an instance for each request, so the header fields below hold only the headers
    /// of the current call and share no state between calls.
    /// </summary>
    [WebService(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]

    public class SPMetadataUpdaterService : WebService
    {
        #region Soap Headers

        /// <summary>
        /// Filled by ASMX from the SOAP header of any method marked with
        /// SoapHeader("ServiceHeader"). Because Verify declares it InOut, the ticket written into
        /// it is sent back to the client.
        /// </summary>
        public SPServiceHeader ServiceHeader;
        /// <summary>
        /// Header read by the update methods. VerifyUpdaterHeader checks its ServiceTicket,
        /// RequestToken and RequestParity together before any item is touched.
        /// </summary>
        public SPMetadataUpdaterHeader UpdaterHeader;
        /// <summary>
        /// Header read by the fetch methods. VerifyFetcherHeader checks its ServiceTicket and
        /// FetchRequestParity.
        /// </summary>
        public SPMetadataFetcherHeader FetcherHeader;

        #endregion

        #region Web Service Methods

        #region Metadatad Updater Web Service Methods

        /// <summary>
        /// Issues the ticket that later calls must present. The header's parity must convert to
        /// ParityConstant and its version must equal ServiceHeaderConstatns.ServiceVersion,
        /// otherwise a client fault is thrown, and a missing header also faults. If both checks
        /// pass and SPContext yields a web, GetNewEntityKey fills the ticket and true is returned.
        /// If the web cannot be read, false is returned with an empty ticket.
        /// </summary>
        [SoapHeader("ServiceHeader", Direction = SoapHeaderDirection.InOut)]
        [WebMethod]
        public bool Verify()
        {
            SPWeb currentWeb = null;
            bool isUserAdmin = false;

            if (ServiceHeader != null)
            {
                // Cleared before any check so that a false result goes back with an empty ticket,
                // not with whatever value the client sent.
                ServiceHeader.ServiceTicket = string.Empty;

                if(ServiceHeader.ServiceParity != null && VerifyServiceParity(ServiceHeader.ServiceParity))
                {                
                    // The version is checked only after the parity passes. A wrong version raises
                    // a SoapHeaderException, while a bad parity raises a plain SoapException.
                    if (ServiceHeader.ServiceVersion != null && ServiceHeader.ServiceVersion == ServiceHeaderConstatns.ServiceVersion)
                    {
                        try
                        {
                            // Reading the context web is the only test made here. An exception
                            // while reading it counts as false rather than as a fault.
                            currentWeb = SPContext.Current.Web;

                            if (currentWeb != null)
                            {
                                isUserAdmin = true;
                            }
                            else
                            {
                                isUserAdmin = false;
                            }
                        }
                        catch (Exception)
                        {
                            isUserAdmin = false;
                        }
                        finally
                        {
                            currentWeb = null;
                        }
                        
                        if (isUserAdmin)
                        {
                            // Returned through the InOut header. The client must send this value
                            // back as ServiceTicket in the updater or fetcher header.
                            ServiceHeader.ServiceTicket = GetNewEntityKey();
                        }
                    }
                    else
                    {
                        throw new SoapHeaderException(ExceptionConstatns.VersionMismatch, SoapException.ClientFaultCode);
                    }
                }
                else
                {
                    throw new SoapException(ExceptionConstatns.SoapExceptionRequestParity, SoapException.ClientFaultCode);
                }
            }
            else
            {
                // A call without the header is rejected. An empty header object is put in the
                // field before the fault is thrown.
                ServiceHeader = new SPServiceHeader();
                ServiceHeader.ServiceTicket = string.Empty;
                ServiceHeader.ServiceParity = string.Empty;
                ServiceHeader.ServiceVersion = string.Empty;

                throw new SoapException(ExceptionConstatns.InvalidSPServiceHeader, SoapException.ClientFaultCode);
            }

            return isUserAdmin;
        }

        /// <summary>
        /// Rewrites system metadata on the document or folder at itemUrl, driven by the flags in
        /// details. The updater header must carry an op code equal to (int)details.UpdateType: for
        /// example UpdateSystemDates|UpdateApprovalStatus is 2 + 16 = 18, so the token must yield
        /// 18. UTC dates are first moved into the web's time zone. Folders and files then follow
        /// separate paths, and each path picks its save calls so the written dates and users
        /// survive the approval change.
        /// </summary>
        [WebMethod]
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public void UpdateSystemMetadata(string itemUrl, SPMetadataUpdateDetails details)
        {
            SPWeb currentWeb = SPContext.Current.Web;
            SPFile selectedItemFile = null;
            SPFolder selectedFolder = null;
            SPListItem selectedItem = null;
            SPRegionalSettings regionSettings = null;
            SPTimeZone timeZone = null;

            // VerifyUpdaterHeader either returns true or throws, so a failed header never reaches
            // the branches below. If currentWeb is null, the method simply returns with nothing
            // changed.
            if (this.VerifyUpdaterHeader((int)details.UpdateType, 1, 31) && currentWeb != null)
            {
                // Dates whose kind is Utc are converted with the web's regional time zone, so the
                // values written into the item fields below are in web-local time. A
                // DateTime.MinValue date means not supplied and becomes now, and a conversion
                // error also falls back to now. Dates sent with the default Local kind pass
                // through unchanged.
                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                {
                    regionSettings = currentWeb.RegionalSettings;
                    timeZone = regionSettings.TimeZone;

                    if (details.CreatedKind == DateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                    {
                        try
                        {
                            details.Created = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : timeZone.UTCToLocalTime(details.Created);
                        }
                        catch (Exception)
                        {
                            details.Created = DateTime.Now;
                        }
                    }

                    if (details.ModifiedKind == DateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                    {
                        try
                        {
                            details.Modified = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : timeZone.UTCToLocalTime(details.Modified);
                        }
                        catch (Exception)
                        {
                            details.Modified = DateTime.Now;
                        }
                    }
                }

                // Folder path. It loads the folder's list item, stages the requested dates and
                // users, saves them onto the current version, then applies any approval change.
                if (details.IsFolder)
                {
                    SPUser selectedUser = currentWeb.CurrentUser;
                    SPUser selectedModifiedUser = currentWeb.CurrentUser;
                    // Both dates default to now. They are replaced only when the matching date
                    // flag is set, and they are kept so the approval step can write the same
                    // values again.
                    DateTime dtCreatedDate = DateTime.Now;
                    DateTime dtModifiedDate = DateTime.Now;
                    // -1 means no user id was given. TryParseIntValue also yields -1 for text that
                    // is not an integer.
                    int createdByUserId = -1;
                    int modifiedByUserId = -1;
                    // Raised whenever a system field is staged. It decides whether
                    // UpdateOverwriteVersion runs and whether the Pending/Scheduled save uses
                    // SystemUpdate or Update.
                    bool bSystemUpdate = false;

                    // The folder's Item is the list item that carries its metadata columns.
                    selectedFolder = currentWeb.GetFolder(itemUrl);

                    if (selectedFolder != null)
                    {
                        selectedItem = selectedFolder.Item;
                    }

                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                    {
                        try
                        {
                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                            {
                                // Created is written to EDITOR_DATE and Modified to MODIFIED_DATE;
                                // MinValue again stands for now.
                                dtCreatedDate = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                selectedItem[SPConstants.SharePointColumns.EDITOR_DATE] = dtCreatedDate;
                                bSystemUpdate = true;
                            }

                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                            {
                                dtModifiedDate = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                selectedItem[SPConstants.SharePointColumns.MODIFIED_DATE] = dtModifiedDate;
                                bSystemUpdate = true;
                            }
                        }
                        catch (Exception ex)
                        {
                            // Any failure while setting a date ends the whole call with a client
                            // fault. Nothing has been saved on this path yet.
                            throw new SoapException(ExceptionConstatns.SystemDateUpdateFailed + ex.Message, SoapException.ClientFaultCode);
                        }
                    }

                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                    {
                        try
                        {
                            // CreatedBy is parsed as a user id and looked up in the web's
                            // AllUsers. A null, unparsable or unknown id falls back to the calling
                            // user, and the finally block writes AUTHOR whichever way the lookup
                            // went. Example: "27" gives user 27, "" gives the caller, and an id
                            // with no user throws inside GetByID and also gives the caller.
                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                            {
                                try
                                {
                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                    {
                                        if (details.CreatedBy != null)
                                        {
                                            TryParseIntValue(details.CreatedBy, out createdByUserId);
                                        }

                                        if (createdByUserId != -1)
                                        {
                                            selectedUser = currentWeb.AllUsers.GetByID(createdByUserId);
                                        }
                                        else
                                        {
                                            selectedUser = currentWeb.CurrentUser;
                                        }
                                    }
                                    else
                                    {
                                        selectedUser = currentWeb.CurrentUser;
                                    }
                                }
                                catch (Exception)
                                {
                                    selectedUser = currentWeb.CurrentUser;
                                }
                                finally
                                {
                                    selectedItem[SPConstants.SharePointColumns.AUTHOR] = selectedUser;
                                    bSystemUpdate = true;
                                }
                            }

                            // Unlike the created-by block, this try runs whenever
                            // UpdateSystemUsers is set. Without the UpdateLastModifiedBy flag,
                            // EDITOR is still written, with the calling user.
                            try
                            {
                                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                {
                                    if (details.ModifiedBy != null)
                                    {
                                        TryParseIntValue(details.ModifiedBy, out modifiedByUserId);
                                    }

                                    if (modifiedByUserId != -1)
                                    {
                                        selectedModifiedUser = currentWeb.AllUsers.GetByID(modifiedByUserId);
                                    }
                                    else
                                    {
                                        selectedModifiedUser = currentWeb.CurrentUser;
                                    }
                                }
                                else
                                {
                                    selectedModifiedUser = currentWeb.CurrentUser;
                                }
                            }
                            catch (Exception)
                            {
                                selectedModifiedUser = currentWeb.CurrentUser;
                            }
                            finally
                            {
                                selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                bSystemUpdate = true;
                            }
                        }
                        catch (Exception ex)
                        {
                            throw new SoapException(ExceptionConstatns.SystemUserUpdateFailed + ex.Message, SoapException.ClientFaultCode);
                        }
                    }

                    // UpdateOverwriteVersion stores the staged dates and users on the current
                    // version instead of adding a new one.
                    if (bSystemUpdate)
                    {
                        selectedItem.UpdateOverwriteVersion();
                    }
                    
                    // Approval step. Pending and Scheduled only need their moderation fields
                    // saved. Other statuses need a second pass, because Update() records a fresh
                    // modified time and editor over the values staged above.
                    if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                    {
                        switch (details.ApprovalStatusType)
                        {
                            case SPContentApprovalStatusType.Pending:
                            case SPContentApprovalStatusType.Scheduled:

                                if (selectedItem.ModerationInformation != null)
                                {
                                    selectedItem.ModerationInformation.Comment = details.Comment;
                                    // This cast relies on SPContentApprovalStatusType having the
                                    // same numbers as SPModerationStatusType: Approved 0, Denied
                                    // 1, Pending 2, Draft 3, Scheduled 4.
                                    selectedItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;

                                    // SystemUpdate is used when system fields were staged, so the
                                    // dates and users just saved are not replaced by new stamps.
                                    if (bSystemUpdate)
                                    {
                                        selectedItem.SystemUpdate();
                                    }
                                    else
                                    {
                                        selectedItem.Update();
                                    }
                                }

                                break;

                            // Approved, Denied and Draft take this path. The status is saved with
                            // Update(), then the requested dates and users are written again from
                            // the values kept above and saved with SystemUpdate, which replaces
                            // the stamps Update() made.
                            default:

                                if (selectedItem.ModerationInformation != null)
                                {
                                    selectedItem.ModerationInformation.Comment = details.Comment;
                                    selectedItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                    selectedItem.Update();
                                }

                                // Reset so the second save happens only if some date or user flag
                                // is actually set.
                                bSystemUpdate = false;

                                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                                {
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                    {
                                        selectedItem[SPConstants.SharePointColumns.EDITOR_DATE] = dtCreatedDate;
                                        bSystemUpdate = true;
                                    }

                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                    {
                                        selectedItem[SPConstants.SharePointColumns.MODIFIED_DATE] = dtModifiedDate;
                                        bSystemUpdate = true;
                                    }
                                }

                                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                                {
                                    try
                                    {
                                        // The same user objects resolved earlier are reused, so
                                        // the second pass does not look the ids up again.
                                        selectedItem[SPConstants.SharePointColumns.AUTHOR] = selectedUser;
                                        selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                        bSystemUpdate = true;
                                    }
                                    catch (Exception ex)
                                    {
                                        throw new SoapException(ExceptionConstatns.SystemUserUpdateFailed + ex.Message, SoapException.ClientFaultCode);
                                    }
                                }

                                if (bSystemUpdate)
                                {
                                    // The comment is written again before SystemUpdate so this
                                    // last save keeps it alongside the restored fields.
                                    if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus &&
                                        selectedItem.ModerationInformation != null)
                                    {
                                        selectedItem.ModerationInformation.Comment = details.Comment;
                                    }

                                    selectedItem.SystemUpdate();
                                }
                                break;
                        }
                    }
                }
                else
                {
                    // File path with UpdateSystemUsers. Instead of editing an existing item, a
                    // file is added at itemUrl with empty content, the chosen author and editor,
                    // and the current UTC time as both timestamps. No other flag in details is
                    // applied on this path.
                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                    {
                        SPUser selectedUser = currentWeb.CurrentUser;
                        SPUser selectedModifiedUser = currentWeb.CurrentUser;
                        int createdByUserId = -1;
                        int modifiedByUserId = -1;

                        try
                        {
                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                            {
                                if (details.CreatedBy != null)
                                {
                                    TryParseIntValue(details.CreatedBy, out createdByUserId);
                                }

                                // Without a valid id both users stay as the calling user set at
                                // the top of this block. Either user can be replaced
                                // independently.
                                if (createdByUserId != -1)
                                {
                                    selectedUser = currentWeb.AllUsers.GetByID(createdByUserId);
                                }
                            }

                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                            {
                                if (details.ModifiedBy != null)
                                {
                                    TryParseIntValue(details.ModifiedBy, out modifiedByUserId);
                                }

                                if (modifiedByUserId != -1)
                                {
                                    selectedModifiedUser = currentWeb.AllUsers.GetByID(modifiedByUserId);
                                }
                            }

                            currentWeb.Files.Add(itemUrl, new byte[0], selectedUser, selectedModifiedUser, DateTime.Now.ToUniversalTime(), DateTime.Now.ToUniversalTime());
                        }
                        catch (Exception ex)
                        {
                            // A failed user lookup or a failed add both surface as the
                            // SystemUserUpdateFailed fault.
                            throw new SoapException(ExceptionConstatns.SystemUserUpdateFailed + ex.Message, SoapException.ClientFaultCode);
                        }
                    }
                    else
                    {
                        // File path without UpdateSystemUsers. One of four branches runs, tested
                        // in this order: approval with dates, approval alone, dates alone, and
                        // PersistSystemUsers alone. Flags 18 (2|16) take the first, 16 the second,
                        // 2 or 10 (2|8) the third, and 8 the fourth. UpdateNone alone (1) matches
                        // none and changes nothing.
                        try
                        {
                            if (details.IsFolder)
                            {
                                selectedFolder = currentWeb.GetFolder(itemUrl);

                                if (selectedFolder != null)
                                {
                                    selectedItem = selectedFolder.Item;
                                }
                            }
                            else
                            {
                                // Loads the document and its list item. If the item is null, all
                                // branches are skipped without an error.
                                selectedItemFile = currentWeb.GetFile(itemUrl);

                                if (selectedItemFile != null)
                                {
                                    selectedItem = selectedItemFile.Item;
                                }

                            }

                            if (selectedItem != null)
                            {
                                // Approval plus dates on a document. Users are resolved only when
                                // PersistSystemUsers is also set, then the switch orders the saves
                                // so status changes do not replace the written values.
                                if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus
                                    && (details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates && !details.IsFolder)
                                {
                                    int createdByUserId = -1;
                                    int modifiedByUserId = -1;
                                    SPUser selectedUser = currentWeb.CurrentUser;
                                    SPUser selectedModifiedUser = currentWeb.CurrentUser;

                                    // When PersistSystemUsers and UpdateCreatedBy are both set,
                                    // the author comes from CreatedBy. modifiedByUserId is then
                                    // set to the caller's ID so the editor is also written, unless
                                    // the next block replaces it. Example: CreatedBy "27" without
                                    // UpdateLastModifiedBy gives author 27 and the caller as
                                    // editor.
                                    if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers &&
                                        (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                    {
                                        if (details.CreatedBy != null)
                                        {
                                            TryParseIntValue(details.CreatedBy, out createdByUserId);
                                        }

                                        if (createdByUserId != -1)
                                        {
                                            selectedUser = currentWeb.AllUsers.GetByID(createdByUserId);
                                        }

                                        modifiedByUserId = selectedModifiedUser.ID;
                                    }

                                    if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers &&
                                        (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                    {
                                        if (details.ModifiedBy != null)
                                        {
                                            // An unparsable ModifiedBy resets modifiedByUserId to
                                            // -1 here, even if the created-by block had set it,
                                            // and then no editor is written.
                                            TryParseIntValue(details.ModifiedBy, out modifiedByUserId);
                                        }

                                        if (modifiedByUserId != -1)
                                        {
                                            selectedModifiedUser = currentWeb.AllUsers.GetByID(modifiedByUserId);
                                        }
                                    }

                                    // Pending, Scheduled and Draft. Dates and users are saved onto
                                    // the current version first, then status and comment are saved
                                    // with SystemUpdate, which leaves those values in place.
                                    switch (details.ApprovalStatusType)
                                    {
                                        case SPContentApprovalStatusType.Pending:                                            
                                        case SPContentApprovalStatusType.Scheduled:
                                        case SPContentApprovalStatusType.Draft:

                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                            {
                                                selectedItem[SPConstants.SharePointColumns.EDITOR_DATE] = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                            }

                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                            {
                                                selectedItem[SPConstants.SharePointColumns.MODIFIED_DATE] = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                            }

                                            if (createdByUserId != -1)
                                            {
                                                selectedItem[SPConstants.SharePointColumns.AUTHOR] = selectedUser;
                                            }
                                            if(modifiedByUserId != -1)
                                            {
                                                selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                            }

                                            selectedItem.UpdateOverwriteVersion();

                                            if (selectedItem.ModerationInformation != null)
                                            {
                                                selectedItem.ModerationInformation.Comment = details.Comment;
                                                selectedItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                selectedItem.SystemUpdate();
                                            }

                                            break;


                                        // Approved and Denied. The fields are staged and
                                        // overwrite-saved, the status is saved with Update() only
                                        // if it actually changes, and then the dates and editor
                                        // are written again and saved with SystemUpdate. AUTHOR is
                                        // not written in this second pass.
                                        default:
                                            bool bIsSystemUpdated = false;
                                           
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                            {
                                                bIsSystemUpdated = true;
                                                selectedItem[SPConstants.SharePointColumns.EDITOR_DATE] = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                            }

                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                            {
                                                bIsSystemUpdated = true;
                                                selectedItem[SPConstants.SharePointColumns.MODIFIED_DATE] = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                            }

                                            if (createdByUserId != -1)
                                            {
                                                bIsSystemUpdated = true;
                                                selectedItem[SPConstants.SharePointColumns.AUTHOR] = selectedUser;
                                            }
                                            if (modifiedByUserId != -1)
                                            {
                                                bIsSystemUpdated = true;
                                                selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                            }

                                            if (bIsSystemUpdated)
                                            {
                                                selectedItem.UpdateOverwriteVersion();
                                            }

                                            // The int comparison skips the Update() call when the
                                            // item already has the requested status, so no extra
                                            // version is created in that case.
                                            if (selectedItem.ModerationInformation != null && (int)selectedItem.ModerationInformation.Status != (int)details.ApprovalStatusType)
                                            {
                                                selectedItem.ModerationInformation.Comment = details.Comment;
                                                selectedItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                selectedItem.Update();
                                            }

                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                            {
                                                selectedItem[SPConstants.SharePointColumns.EDITOR_DATE] = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                            }

                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                            {
                                                selectedItem[SPConstants.SharePointColumns.MODIFIED_DATE] = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                            }

                                            if (modifiedByUserId != -1)
                                            {                                                
                                                selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                            }

                                            if (selectedItem.ModerationInformation != null)
                                            {
                                                selectedItem.ModerationInformation.Comment = details.Comment;
                                            }

                                            // This SystemUpdate runs even when no date or user was
                                            // written, saving at least the comment.
                                            selectedItem.SystemUpdate();
                                            break;
                                    }
                                }
                                else if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                                {
                                    // Approval without dates. Users are resolved as in the branch
                                    // above. The user-keeping saves run only when an editor id
                                    // results; otherwise only status and comment are saved.
                                    int createdByUserId = -1;
                                    int modifiedByUserId = -1;
                                    SPUser selectedUser = currentWeb.CurrentUser;
                                    SPUser selectedModifiedUser = currentWeb.CurrentUser;

                                    if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers && (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy && !details.IsFolder)
                                    {
                                        if (details.CreatedBy != null)
                                        {
                                            TryParseIntValue(details.CreatedBy, out createdByUserId);
                                        }

                                        if (createdByUserId != -1)
                                        {
                                            selectedUser = currentWeb.AllUsers.GetByID(createdByUserId);
                                        }

                                        modifiedByUserId = selectedModifiedUser.ID;
                                    }

                                    if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers && (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy && !details.IsFolder && details.ModifiedBy != null)
                                    {
                                        TryParseIntValue(details.ModifiedBy, out modifiedByUserId);
                                    }

                                    // An editor id is what selects the user-keeping path. It is
                                    // the parsed ModifiedBy, or the caller's ID when a created-by
                                    // id was requested.
                                    if (modifiedByUserId != -1)
                                    {
                                        selectedModifiedUser = currentWeb.AllUsers.GetByID(modifiedByUserId);

                                        switch (details.ApprovalStatusType)
                                        {
                                            case SPContentApprovalStatusType.Pending:                                            
                                            case SPContentApprovalStatusType.Scheduled:
                                                // Author and editor are overwrite-saved first, then
                                                // the status goes in with SystemUpdate so those
                                                // users stay.
                                                if (createdByUserId != -1)
                                                {
                                                    selectedItem[SPConstants.SharePointColumns.AUTHOR] = selectedUser;
                                                }
                                                selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                                selectedItem.UpdateOverwriteVersion();

                                                if (selectedItem.ModerationInformation != null)
                                                {
                                                    selectedItem.ModerationInformation.Comment = details.Comment;
                                                    selectedItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                    selectedItem.SystemUpdate();
                                                }
                                                break;

                                            // Draft shares the default path here, whereas in the
                                            // dates-and-approval branch it is grouped with Pending
                                            // and Scheduled.
                                            case SPContentApprovalStatusType.Draft:
                                            default:
                                                if (createdByUserId != -1)
                                                {
                                                    selectedItem[SPConstants.SharePointColumns.AUTHOR] = selectedUser;
                                                }
                                                selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                                selectedItem.UpdateOverwriteVersion();

                                                // The status is saved with Update() only when it
                                                // changes. That save stamps the caller as editor,
                                                // which the lines below undo.
                                                if (selectedItem.ModerationInformation != null && (int)selectedItem.ModerationInformation.Status != (int)details.ApprovalStatusType)
                                                {
                                                    selectedItem.ModerationInformation.Comment = details.Comment;
                                                    selectedItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                    selectedItem.Update();
                                                }

                                                // EDITOR is set again after Update() so the final
                                                // SystemUpdate restores the chosen editor.
                                                selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;

                                                if (selectedItem.ModerationInformation != null)
                                                {
                                                    selectedItem.ModerationInformation.Comment = details.Comment;
                                                }

                                                selectedItem.SystemUpdate();
                                                break;
                                        }
                                    }
                                    else
                                    {
                                        // No editor id: a plain Update() saves status and comment
                                        // as a normal change by the caller.
                                        if (selectedItem.ModerationInformation != null)
                                        {
                                            selectedItem.ModerationInformation.Comment = details.Comment;
                                            selectedItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                            selectedItem.Update();
                                        }
                                    }
                                }
                                else if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates && !details.IsFolder)
                                {
                                    // Dates without approval on a document. The author and editor
                                    // are written when a created-by id is requested, the dates are
                                    // staged, an explicit ModifiedBy replaces the editor, and
                                    // everything is saved once with UpdateOverwriteVersion.
                                    int createdByUserId = -1;
                                    int modifiedByUserId = -1;
                                    SPUser selectedUser = currentWeb.CurrentUser;
                                    SPUser selectedModifiedUser = currentWeb.CurrentUser;

                                    if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers && (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy && !details.IsFolder)
                                    {
                                        if (details.CreatedBy != null)
                                        {
                                            TryParseIntValue(details.CreatedBy, out createdByUserId);
                                        }

                                        if (createdByUserId != -1)
                                        {
                                            selectedUser = currentWeb.AllUsers.GetByID(createdByUserId);
                                        }

                                        modifiedByUserId = selectedModifiedUser.ID;
                                    }

                                    // EDITOR is written here as the caller together with the
                                    // author. The ModifiedBy block below may replace it.
                                    if (createdByUserId != -1)
                                    {
                                        selectedItem[SPConstants.SharePointColumns.AUTHOR] = selectedUser;
                                        selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                    }

                                    if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers && (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy && !details.IsFolder && details.ModifiedBy != null)
                                    {
                                        TryParseIntValue(details.ModifiedBy, out modifiedByUserId);
                                    }

                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                    {
                                        selectedItem[SPConstants.SharePointColumns.EDITOR_DATE] = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                    }

                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                    {
                                        selectedItem[SPConstants.SharePointColumns.MODIFIED_DATE] = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                    }

                                    // modifiedByUserId may still hold the caller's ID from the
                                    // created-by block. In that case the caller is looked up again
                                    // and written as editor.
                                    if (modifiedByUserId != -1)
                                    {
                                        selectedModifiedUser = currentWeb.AllUsers.GetByID(modifiedByUserId);
                                        selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                    }

                                    selectedItem.UpdateOverwriteVersion();
                                }
                                else if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers)
                                {
                                    // PersistSystemUsers alone needs at least one user flag. The
                                    // same author and editor logic as the dates branch runs, but
                                    // the item is saved only when some id was resolved.
                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy || (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                    {
                                        if (!details.IsFolder)
                                        {
                                            int createdByUserId = -1;
                                            int modifiedByUserId = -1;
                                            SPUser selectedUser = currentWeb.CurrentUser;
                                            SPUser selectedModifiedUser = currentWeb.CurrentUser;

                                            if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers && (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy && !details.IsFolder)
                                            {
                                                if (details.CreatedBy != null)
                                                {
                                                    TryParseIntValue(details.CreatedBy, out createdByUserId);
                                                }

                                                if (createdByUserId != -1)
                                                {
                                                    selectedUser = currentWeb.AllUsers.GetByID(createdByUserId);
                                                }

                                                modifiedByUserId = selectedModifiedUser.ID;
                                            }

                                            if (createdByUserId != -1)
                                            {
                                                selectedItem[SPConstants.SharePointColumns.AUTHOR] = selectedUser;
                                                selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                            }

                                            if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers && (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy && !details.IsFolder && details.ModifiedBy != null)
                                            {
                                                TryParseIntValue(details.ModifiedBy, out modifiedByUserId);
                                            }

                                            if (modifiedByUserId != -1)
                                            {
                                                selectedModifiedUser = currentWeb.AllUsers.GetByID(modifiedByUserId);
                                                selectedItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                            }

                                            // Example: no UpdateCreatedBy flag and ModifiedBy
                                            // "abc" leaves both ids at -1, so nothing is saved.
                                            if (createdByUserId != -1 || modifiedByUserId != -1)
                                            {
                                                selectedItem.UpdateOverwriteVersion();
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // Any failure in these branches becomes one catch-all library fault.
                            // Saves already made earlier in the same branch stay in place.
                            throw new SoapException(ExceptionConstatns.CatchAllLibraryMetadataUpdateException + ex.Message, SoapException.ClientFaultCode);
                        }
                        finally
                        {
                            selectedItemFile = null;
                            selectedItem = null;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Sets field values on the list item at itemUrl from XML. Each element with tag
        /// FieldTagName names a column in its DisplayAttribute attribute and carries the value as
        /// inner text. doesVersionSupressRequired chooses SystemUpdate, which keeps the modified
        /// date and editor, over Update. A null updateXml does nothing.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [WebMethod]
        public void UpdateListItem(string itemUrl, bool doesVersionSupressRequired, XmlElement updateXml)
        {
            SPWeb currentWeb = SPContext.Current.Web;

            if (updateXml != null)
            {
                SPListItem selectedListItem = null;

                try
                {
                    selectedListItem = currentWeb.GetListItem(itemUrl);

                    if (selectedListItem != null)
                    {
                        XmlNodeList nodeList = updateXml.GetElementsByTagName(SPConstants.ListItemUpdateConstatns.FieldTagName);

                        if (nodeList != null)
                        {
                            foreach (XmlNode node in nodeList)
                            {
                                // The attribute value is used directly as the item indexer key. A
                                // missing attribute or an unknown column throws, and the whole
                                // call faults before either save runs.
                                selectedListItem[node.Attributes[SPConstants.ListItemUpdateConstatns.DisplayAttribute].Value] = node.InnerText;
                            }

                            if (doesVersionSupressRequired)
                            {
                                selectedListItem.SystemUpdate();
                            }
                            else
                            {
                                selectedListItem.Update();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(ExceptionConstatns.ListItemMetadataUpdateException + ex.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    selectedListItem = null;
                }
            }
        }

        /// <summary>
        /// Updates the list item at itemUrl. When itemUrl is null or empty, it instead adds a new
        /// item to the list at listUrl under folderUrl. It then applies the XML field values and
        /// the system metadata in details. It returns the saved item's URL; if nothing was saved,
        /// it returns itemUrl as passed in, which is empty for a new item. If both updateXml and
        /// details are null, nothing happens.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [WebMethod]
        public string AddOrUpdateListItem(string listUrl, string folderUrl, string itemUrl, bool doesVersionSupressRequired, 
            XmlElement updateXml, SPMetadataUpdateDetails details)
        {
            SPWeb currentWeb = SPContext.Current.Web;
            SPListItem selectedListItem = null;
            SPList selectedList = null;
            SPRegionalSettings regionSettings = null;
            SPTimeZone timeZone = null;

            if (updateXml != null || details != null)
            {
                try
                {
                    if (currentWeb != null)
                    {
                        // Same UTC-to-web-time conversion as in UpdateSystemMetadata. Here details
                        // may be null, so it is tested first.
                        if (details != null && (details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                        {
                            regionSettings = currentWeb.RegionalSettings;
                            timeZone = regionSettings.TimeZone;

                            if (details.CreatedKind == DateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                            {
                                try
                                {
                                    details.Created = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : timeZone.UTCToLocalTime(details.Created);
                                }
                                catch (Exception)
                                {
                                    details.Created = DateTime.Now;
                                }
                            }

                            if (details.ModifiedKind == DateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                            {
                                try
                                {
                                    details.Modified = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : timeZone.UTCToLocalTime(details.Modified);
                                }
                                catch (Exception)
                                {
                                    details.Modified = DateTime.Now;
                                }
                            }
                        }

                        try
                        {
                            if (string.IsNullOrEmpty(itemUrl))
                            {
                                selectedList = currentWeb.GetList(listUrl);

                                if (selectedList != null)
                                {
                                    // The new item is created in folderUrl as an ordinary
                                    // file-type entry and is not stored until the final Update or
                                    // SystemUpdate.
                                    selectedListItem = selectedList.Items.Add(folderUrl, SPFileSystemObjectType.File);
                                }
                                else
                                {
                                    throw new ApplicationException(ExceptionConstatns.EmptySPList);
                                }
                            }
                            else
                            {
                                selectedListItem = currentWeb.GetListItem(itemUrl);
                            }

                            if (selectedListItem != null)
                            {
                                SPUser selectedUser = currentWeb.CurrentUser;
                                SPUser selectedModifiedUser = currentWeb.CurrentUser;
                                DateTime dtCreateDate = DateTime.Now, dtModifyDate = DateTime.Now;
                                int createdByUserId = -1, modifiedByUserId = -1;
                                bool bContinueUpdate = false;

                                if (updateXml != null)
                                {
                                    XmlNodeList nodeList = updateXml.GetElementsByTagName(SPConstants.ListItemUpdateConstatns.FieldTagName);

                                    if (nodeList != null)
                                    {
                                        // Fields that cannot be set are skipped one by one.
                                        // bContinueUpdate is raised before each assignment, so
                                        // even a field that fails marks the item for saving.
                                        foreach (XmlNode node in nodeList)
                                        {
                                            try
                                            {
                                                bContinueUpdate = true;
                                                selectedListItem[node.Attributes[SPConstants.ListItemUpdateConstatns.DisplayAttribute].Value] = node.InnerText;
                                            }
                                            catch (Exception)
                                            {
                                                continue;
                                            }
                                        }
                                    }
                                }

                                // Dates and users are staged with the same rules as
                                // UpdateSystemMetadata. Unknown or missing user ids fall back to
                                // the calling user, and date or user failures become their own
                                // faults.
                                if (details != null)
                                {
                                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                                    {
                                        try
                                        {
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                            {
                                                dtCreateDate = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                                selectedListItem[SPConstants.SharePointColumns.EDITOR_DATE] = dtCreateDate;
                                                bContinueUpdate = true;
                                            }
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                            {
                                                dtModifyDate = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                                selectedListItem[SPConstants.SharePointColumns.MODIFIED_DATE] = dtModifyDate;
                                                bContinueUpdate = true;
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            throw new SoapException(ExceptionConstatns.SystemDateUpdateFailed + ex.Message, SoapException.ClientFaultCode);
                                        }
                                    }

                                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                                    {
                                        try
                                        {
                                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                            {
                                                try
                                                {
                                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                                    {
                                                        if (details.CreatedBy != null)
                                                        {
                                                            TryParseIntValue(details.CreatedBy, out createdByUserId);
                                                        }

                                                        if (createdByUserId != -1)
                                                        {
                                                            selectedUser = currentWeb.AllUsers.GetByID(createdByUserId);
                                                        }
                                                        else
                                                        {
                                                            selectedUser = currentWeb.CurrentUser;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        selectedUser = currentWeb.CurrentUser;
                                                    }
                                                }
                                                catch (Exception)
                                                {
                                                    selectedUser = currentWeb.CurrentUser;
                                                }
                                                finally
                                                {
                                                    selectedListItem[SPConstants.SharePointColumns.AUTHOR] = selectedUser;
                                                    bContinueUpdate = true;
                                                }
                                            }

                                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                            {
                                                try
                                                {
                                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                                    {
                                                        if (details.ModifiedBy != null)
                                                        {
                                                            TryParseIntValue(details.ModifiedBy, out modifiedByUserId);
                                                        }

                                                        if (modifiedByUserId != -1)
                                                        {
                                                            selectedModifiedUser = currentWeb.AllUsers.GetByID(modifiedByUserId);
                                                        }
                                                        else
                                                        {
                                                            selectedModifiedUser = currentWeb.CurrentUser;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        selectedModifiedUser = currentWeb.CurrentUser;
                                                    }
                                                }
                                                catch (Exception)
                                                {
                                                    selectedModifiedUser = currentWeb.CurrentUser;
                                                }
                                                finally
                                                {
                                                    selectedListItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                                    bContinueUpdate = true;
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            throw new SoapException(ExceptionConstatns.SystemUserUpdateFailed + ex.Message, SoapException.ClientFaultCode);
                                        }
                                    }

                                    // Approval status is staged only when the item has moderation
                                    // information. An unmoderated item ignores the flag without
                                    // error.
                                    if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                                    {
                                        if (selectedListItem.ModerationInformation != null)
                                        {
                                            selectedListItem.ModerationInformation.Comment = details.Comment;
                                            selectedListItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                            bContinueUpdate = true;
                                        }                                        
                                    }
                                    else if ((selectedList ?? selectedListItem.ParentList).EnableModeration && details.SuppressVersion)
                                    {
                                        // selectedList is set only when a new item was added; for
                                        // an existing item its parent list is used. On a moderated
                                        // list with SuppressVersion, the current comment and
                                        // status are written back unchanged, which only marks the
                                        // item for saving. Errors here are ignored.
                                        try
                                        {
                                            if (selectedListItem.ModerationInformation != null)
                                            {
                                                string comment = selectedListItem.ModerationInformation.Comment;
                                                SPModerationStatusType statusType = selectedListItem.ModerationInformation.Status;

                                                selectedListItem.ModerationInformation.Comment = comment;
                                                selectedListItem.ModerationInformation.Status = statusType;

                                                bContinueUpdate = true;
                                            }
                                        }
                                        catch (Exception)
                                        {                                            
                                        }
                                    }
                                }

                                // Final save. With no details, or UpdateType exactly UpdateNone,
                                // SystemUpdate saves without a new version. Otherwise Update()
                                // runs only if something was staged. Because UpdateNone is bit 1,
                                // a value such as 3 (UpdateNone|UpdateSystemDates) goes to
                                // Update().
                                if (details == null || details.UpdateType == SPMetadataUpdateType.UpdateNone)
                                {
                                    selectedListItem.SystemUpdate();
                                    itemUrl = selectedListItem.Url;
                                }
                                else if (bContinueUpdate)
                                {
                                    selectedListItem.Update();
                                    itemUrl = selectedListItem.Url;
                                }
                            }
                            else
                            {
                                throw new ApplicationException(ExceptionConstatns.EmptySPListItem);
                            }
                        }
                        catch(Exception ex)
                        {
                            // Inner failures get the UpdateListItemWithXmlFailed prefix and are
                            // then wrapped again by the outer catch. A date failure therefore
                            // reaches the client with three prefixes before the original message.
                            throw new SoapException(ExceptionConstatns.UpdateListItemWithXmlFailed + ex.Message, SoapException.ClientFaultCode);
                        }
                        finally
                        {
                            selectedList = null;
                            selectedListItem = null;
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(ExceptionConstatns.ListItemMetadataUpdateException + ex.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    selectedListItem = null;
                }
            }

            return itemUrl;
        }

        /// <summary>
        /// Adds fileName with the given bytes to the attachments of the list item at itemUrl. It
        /// saves with SystemUpdate, so the item's modified date and editor are not changed by the
        /// attachment. Errors come back as client faults carrying only the original message.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [WebMethod]
        public void AddAttachment(string itemUrl, string fileName, byte[] content)
        {
            SPWeb currentWeb = SPContext.Current.Web;
            SPListItem selectedListItem = null;
            SPAttachmentCollection attachCollection = null;

            if (currentWeb != null)
            {
                try
                {
                    selectedListItem = currentWeb.GetListItem(itemUrl);

                    if (selectedListItem != null)
                    {
                        attachCollection = selectedListItem.Attachments;

                        if (attachCollection != null)
                        {
                            attachCollection.Add(fileName, content);
                            selectedListItem.SystemUpdate();
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(ex.Message, SoapException.ClientFaultCode);
                }
            }
        }

        /// <summary>
        /// Deletes the named attachment from the item at itemUrl and saves with SystemUpdate. A
        /// missing item or currentWeb makes the call a silent no-op, while a failed delete is
        /// returned as a client fault with the original message.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [WebMethod]
        public void RemoveAttachment(string itemUrl, string fileName)
        {
            SPWeb currentWeb = SPContext.Current.Web;
            SPListItem selectedListItem = null;
            SPAttachmentCollection attachCollection = null;

            if (currentWeb != null)
            {
                try
                {
                    selectedListItem = currentWeb.GetListItem(itemUrl);

                    if (selectedListItem != null)
                    {
                        attachCollection = selectedListItem.Attachments;

                        if (attachCollection != null)
                        {
                            attachCollection.Delete(fileName);
                            selectedListItem.SystemUpdate();
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(ex.Message, SoapException.ClientFaultCode);
                }
            }
        }

        /// <summary>
        /// List-item counterpart of UpdateSystemMetadata. After the same header check and UTC
        /// conversion, it stages dates, users and approval status on the item at itemUrl and saves
        /// once. The save depends on SuppressVersion: false gives Update() and a new version; true
        /// with UpdateType exactly UpdateNone gives SystemUpdate; true with any other flags gives
        /// UpdateOverwriteVersion.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [WebMethod]
        public void UpdateListItemSystemMetadata(string itemUrl, SPMetadataUpdateDetails details)
        {
            SPWeb currentWeb = SPContext.Current.Web;
            SPList listOfItem = null;
            SPListItem selectedListItem = null;
            SPRegionalSettings regionSettings = null;
            SPTimeZone timeZone = null;

            if (this.VerifyUpdaterHeader((int)details.UpdateType, 1, 31) && currentWeb != null)
            {
                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                {
                    regionSettings = currentWeb.RegionalSettings;
                    timeZone = regionSettings.TimeZone;

                    if (details.CreatedKind == DateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                    {
                        try
                        {
                            details.Created = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : timeZone.UTCToLocalTime(details.Created);
                        }
                        catch (Exception)
                        {
                            details.Created = DateTime.Now;
                        }
                    }

                    if (details.ModifiedKind == DateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                    {
                        try
                        {
                            details.Modified = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : timeZone.UTCToLocalTime(details.Modified);
                        }
                        catch (Exception)
                        {
                            details.Modified = DateTime.Now;
                        }
                    }
                }

                try
                {
                    selectedListItem = currentWeb.GetListItem(itemUrl);

                    // The parent list is read here for the moderation tests below. This happens
                    // before the null test on the item.
                    listOfItem = selectedListItem.ParentList;                    

                    if (selectedListItem != null)
                    {
                        SPUser selectedUser = currentWeb.CurrentUser;
                        SPUser selectedModifiedUser = currentWeb.CurrentUser;
                        DateTime dtCreateDate = DateTime.Now, dtModifyDate = DateTime.Now;
                        int createdByUserId = -1, modifiedByUserId = -1;
                        bool bSystemUpdate = false;

                        // Only when SuppressVersion is set and the list has no moderation:
                        // FILE_SYSTEM_OBJECT_TYPE is set to 3 and saved with SystemUpdate, with
                        // errors ignored. The in-memory value is then set back to 0, and the item
                        // is flagged for the final save.
                        if (details.SuppressVersion && selectedListItem.ModerationInformation == null && !listOfItem.EnableModeration)
                        {
                            try
                            {
                                selectedListItem[SPConstants.SharePointColumns.FILE_SYSTEM_OBJECT_TYPE] = 3;
                                selectedListItem.SystemUpdate();
                            }
                            catch (Exception)
                            {
                            }
                            finally
                            {
                                selectedListItem[SPConstants.SharePointColumns.FILE_SYSTEM_OBJECT_TYPE] = 0;
                                bSystemUpdate = true;
                            }
                        }

                        // Dates go to EDITOR_DATE and MODIFIED_DATE as in the other update
                        // methods, with MinValue meaning now. Any failure becomes the
                        // SystemDateUpdateFailed fault.
                        if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                        {
                            try
                            {
                                if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                {
                                    dtCreateDate = (details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created;
                                    selectedListItem[SPConstants.SharePointColumns.EDITOR_DATE] = dtCreateDate;
                                    bSystemUpdate = true;
                                }
                                if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                {
                                    dtModifyDate = (details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified;
                                    selectedListItem[SPConstants.SharePointColumns.MODIFIED_DATE] = dtModifyDate;
                                    bSystemUpdate = true;
                                }
                            }
                            catch (Exception ex)
                            {
                                throw new SoapException(ExceptionConstatns.SystemDateUpdateFailed + ex.Message, SoapException.ClientFaultCode);
                            }
                        }

                        if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                        {
                            try
                            {
                                // Same user resolution as UpdateSystemMetadata: unknown, missing
                                // or unparsable ids fall back to the caller. The finally blocks
                                // write AUTHOR and EDITOR for each requested flag whichever way
                                // the lookup went.
                                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                {
                                    try
                                    {
                                        if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                        {
                                            if (details.CreatedBy != null)
                                            {
                                                TryParseIntValue(details.CreatedBy, out createdByUserId);
                                            }

                                            if (createdByUserId != -1)
                                            {
                                                selectedUser = currentWeb.AllUsers.GetByID(createdByUserId);
                                            }
                                            else
                                            {
                                                selectedUser = currentWeb.CurrentUser;
                                            }
                                        }
                                        else
                                        {
                                            selectedUser = currentWeb.CurrentUser;
                                        }
                                    }
                                    catch (Exception)
                                    {
                                        selectedUser = currentWeb.CurrentUser;
                                    }
                                    finally
                                    {
                                        selectedListItem[SPConstants.SharePointColumns.AUTHOR] = selectedUser;
                                        bSystemUpdate = true;
                                    }
                                }

                                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                {
                                    try
                                    {
                                        if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                        {
                                            if (details.ModifiedBy != null)
                                            {
                                                TryParseIntValue(details.ModifiedBy, out modifiedByUserId);
                                            }

                                            if (modifiedByUserId != -1)
                                            {
                                                selectedModifiedUser = currentWeb.AllUsers.GetByID(modifiedByUserId);
                                            }
                                            else
                                            {
                                                selectedModifiedUser = currentWeb.CurrentUser;
                                            }
                                        }
                                        else
                                        {
                                            selectedModifiedUser = currentWeb.CurrentUser;
                                        }
                                    }
                                    catch (Exception)
                                    {
                                        selectedModifiedUser = currentWeb.CurrentUser;
                                    }
                                    finally
                                    {
                                        selectedListItem[SPConstants.SharePointColumns.EDITOR] = selectedModifiedUser;
                                        bSystemUpdate = true;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                throw new SoapException(ExceptionConstatns.SystemUserUpdateFailed + ex.Message, SoapException.ClientFaultCode);
                            }
                        }

                        // Status and comment are staged only when the item has moderation
                        // information.
                        if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                        {
                            if (selectedListItem.ModerationInformation != null)
                            {
                                selectedListItem.ModerationInformation.Comment = details.Comment;
                                selectedListItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                bSystemUpdate = true;
                            }
                        }
                        else if (listOfItem.EnableModeration && details.SuppressVersion)
                        {
                            // On a moderated list with SuppressVersion but no approval flag, the
                            // current comment and status are written back unchanged. This raises
                            // bSystemUpdate so the final save still runs.
                            try
                            {
                                if (selectedListItem.ModerationInformation != null)
                                {
                                    string comment = selectedListItem.ModerationInformation.Comment;
                                    SPModerationStatusType statusType = selectedListItem.ModerationInformation.Status;

                                    selectedListItem.ModerationInformation.Comment = comment;
                                    selectedListItem.ModerationInformation.Status = statusType;

                                    bSystemUpdate = true;
                                }
                            }
                            catch (Exception)
                            {
                            }
                        }

                        // Nothing is saved unless a field was staged. Example: SuppressVersion
                        // true with flags 2 writes the dates onto the current version via
                        // UpdateOverwriteVersion.
                        if (bSystemUpdate)
                        {
                            if (!details.SuppressVersion)
                            {
                                selectedListItem.Update();
                            }
                            else if (details.UpdateType == SPMetadataUpdateType.UpdateNone)
                            {
                                selectedListItem.SystemUpdate();
                            }
                            else
                            {
                                selectedListItem.UpdateOverwriteVersion();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Every failure below the header check, including the date and user faults, is
                    // wrapped once more with the catch-all list prefix.
                    throw new SoapException(ExceptionConstatns.CatchAllListMetadataUpdateException + ex.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    listOfItem = null;
                    selectedListItem = null;
                }
            }
        }

        /// <summary>
        /// Returns the ADsPath of the directory object whose SID is accountName. It binds to an
        /// LDAP SID path through AudienceManager.SGetADsProp and takes the first value returned, or
        /// an empty string when nothing comes back. A failed fetcher-header check throws before any
        /// lookup.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [WebMethod]
        public string GetADsPath(string accountName)
        {
            string adspath = string.Empty;

            if (VerifyFetcherHeader())
            {
                try
                {
                    // accountName is placed into the SID binding syntax exactly as given, so it
                    // must already be a SID in string form.
                    string accountPath = "LDAP://<SID=" + accountName + ">";
                    string prop = "ADsPath";
                    string[] lstProperties = new string[0];
                    ArrayList arrListUserADSPaths = AudienceManager.SGetADsProp(accountPath, prop, ref lstProperties);

                    if (arrListUserADSPaths != null && arrListUserADSPaths.Count > 0)
                    {
                        adspath = (string)arrListUserADSPaths[0];
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(ExceptionConstatns.ActiveDirectoryQueryFailed + ex.Message, SoapException.ClientFaultCode);
                }
            }

            return adspath;
        }

        /// <summary>
        /// Lists every audience in the audience manager as name and ID-string pairs. An audience
        /// whose properties cannot be read is skipped, while a failure to load the collection
        /// becomes a client fault.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [WebMethod]
        public List<SPGlobalAudience> GetGlobalAudiences()
        {
            List<SPGlobalAudience> lstGlobalAudiences = new List<SPGlobalAudience>();

            if (VerifyFetcherHeader())
            {
                try
                {
                    AudienceManager audManager = new AudienceManager();
                    AudienceCollection audCollection = audManager.Audiences;

                    foreach (Audience tempAudience in audCollection)
                    {
                        try
                        {
                            lstGlobalAudiences.Add(new SPGlobalAudience(tempAudience.AudienceName, tempAudience.AudienceID.ToString()));
                        }
                        catch (Exception)
                        {
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(ExceptionConstatns.AudienceMembershipsMigrationFailed + ex.Message, SoapException.ClientFaultCode);
                }
            }

            return lstGlobalAudiences;
        }

        /// <summary>
        /// Checks in the document at itemUrl with SPCheckinType.OverwriteCheckIn, which replaces
        /// the current version instead of adding one, and returns true. A document that is not
        /// checked out, or a null file, raises a fault. false is returned only when there is no
        /// context web.
        /// </summary>
        [WebMethod]
        public bool OverwriteCheckIn(string itemUrl, string comments)
        {
            bool isValid = false;
            SPWeb currentWeb = SPContext.Current.Web;
            SPFile selectedItemFile = null;

            try
            {
                if (currentWeb != null)
                {
                    selectedItemFile = currentWeb.GetFile(itemUrl);

                    if (selectedItemFile != null)
                    {
                        if (selectedItemFile.CheckOutStatus != (int)SPFile.SPCheckOutStatus.None)
                        {
                            selectedItemFile.CheckIn(comments, SPCheckinType.OverwriteCheckIn);
                            isValid = true;
                        }
                        else
                        {
                            throw new SoapException(ExceptionConstatns.NotCheckedOutDocument, SoapException.ClientFaultCode);
                        }
                    }
                    else
                    {
                        throw new SoapException(ExceptionConstatns.InvalidSPFile, SoapException.ClientFaultCode);
                    }
                }
            }
            catch (Exception ex)
            {
                // The faults thrown above are caught here as well and rethrown with just their
                // message.
                throw new SoapException(ex.Message, SoapException.ClientFaultCode);
            }
            finally
            {
                currentWeb = null;
                selectedItemFile = null;
            }

            return isValid;
        }

        /// <summary>
        /// Wraps propertyID in a one-element identifier array and returns its BDC encoded entity
        /// instance id. GetLobRecordByID compares its input against this same encoding.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [WebMethod]
        public string GetEncodedPropertyID(string propertyID)
        {
            return EntityInstanceIdEncoder.EncodeEntityInstanceId(new object[] { propertyID });
        }

        /// <summary>
        /// Returns the names of the finder filters of the BDC entity behind a Business Data field.
        /// The site at url is opened, the list is taken by listGuid, and the field by its internal
        /// name. The field's SystemInstanceName selects the LOB system instance and its EntityName
        /// selects the entity. Errors are collected as text and thrown once after the site and web
        /// are disposed. If the instance or entity is not found without an error, an empty list is
        /// returned.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [WebMethod]
        public List<string> GetBdcFilters(string url, Guid listGuid, string fieldName)
        {
            List<string> bdcFilters = new List<string>();

            string strException = string.Empty;

            using (SPSite top0OfSite = new SPSite(url))
            {
                try
                {
                    using (SPWeb currentWeb = top0OfSite.OpenWeb())
                    {
                        try
                        {
                            #region GET BDC DETAILS
                            SPList currentBdcList = currentWeb.Lists[listGuid];

                            SPField currentField = currentBdcList.Fields.GetFieldByInternalName(fieldName);

                            // The cast throws if the field is not a Business Data field. That
                            // error is caught below and reported as a filter retrieval fault.
                            Microsoft.SharePoint.Portal.WebControls.BusinessDataField currentBdcField = (Microsoft.SharePoint.Portal.WebControls.BusinessDataField)currentField;

                            #region GET BDC ENTITY INSTANCES
                            NamedLobSystemInstanceDictionary lobSystemInstDictionary = null;
                            LobSystemInstance lobInst = null;
                            Entity bdcEntity = null;

                            try
                            {
                                lobSystemInstDictionary = ApplicationRegistry.GetLobSystemInstances();

                                if (lobSystemInstDictionary != null && lobSystemInstDictionary.Count > 0 &&
                                     lobSystemInstDictionary.ContainsKey(currentBdcField.SystemInstanceName))
                                {
                                    lobInst = lobSystemInstDictionary[currentBdcField.SystemInstanceName];

                                    if (lobInst != null)
                                    {
                                        NamedEntityDictionary lobEntityDictionary = lobInst.GetEntities();

                                        if (lobEntityDictionary != null && lobEntityDictionary.ContainsKey(currentBdcField.EntityName))
                                        {
                                            bdcEntity = lobEntityDictionary[currentBdcField.EntityName];
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Lookup errors are only recorded here. A later recorded error
                                // replaces this text, and only the last message is thrown at the
                                // end.
                                strException = ex.Message;
                            }
                            #endregion

                            #region GET BDC FILTERS
                            FilterCollection currentEntitySpecificFilters = null;

                            if(bdcEntity != null)
                            {
                                  currentEntitySpecificFilters = bdcEntity.GetFinderFilters();

                                  if (currentEntitySpecificFilters != null && currentEntitySpecificFilters.Count > 0)
                                  {
                                      // Each filter contributes only its Name; duplicates from the
                                      // collection are kept as they are.
                                      foreach (FilterBase fil in currentEntitySpecificFilters)
                                      {
                                          bdcFilters.Add(fil.Name);
                                      }
                                  }
                            }
                            #endregion
                            #endregion
                        }
                        catch (Exception ex)
                        {
                            strException = "(SPMetadataUpdater Web Service Class) ERROR in retrieving filters from the BDC entity. Exception details :" + ex.Message + " ";
                        }
                    }
                }
                catch (Exception ex)
                {
                    strException =  "(SPMetadataUpdater Web Service Class) ERROR while trying to open the specified web : " + url + " . Exception details : " + ex.Message + " ";
                }
            }

            // Runs after the using blocks have closed, so the site and web are already disposed
            // when the fault is raised.
            if (!string.IsNullOrEmpty(strException))
            {
                throw new SoapException(strException, SoapException.ClientFaultCode);
            }

            return bdcFilters;
        }

        /// <summary>
        /// Looks up one LOB record for a Business Data field and returns its key and all its
        /// display fields. The field, LOB system instance and entity are found as in GetBdcFilters.
        /// The encoded identifier is then decoded and matched with FindSpecific, and the result is
        /// checked by re-encoding its key. Errors are collected as text and thrown once at the end.
        /// null is returned when the entity is not found and no error was recorded.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [WebMethod]
        public LobSystemDetails GetLobRecordByID(string url, Guid listGuid, string fieldName, string encodedIdentifier)
        {
            LobSystemDetails lobDetails = null;

            string strException = string.Empty;

            try
            {
                using (SPSite top0OfSite = new SPSite(url))
                {
                    try
                    {
                        using (SPWeb currentWeb = top0OfSite.OpenWeb())
                        {
                            try
                            {
                                #region GET BDC DETAILS
                                SPList currentBdcList = currentWeb.Lists[listGuid];

                                SPField currentField = currentBdcList.Fields.GetFieldByInternalName(fieldName);

                                Microsoft.SharePoint.Portal.WebControls.BusinessDataField currentBdcField = (Microsoft.SharePoint.Portal.WebControls.BusinessDataField)currentField;
                                #endregion

                                #region GET BDC ENTITY INSTANCES
                                NamedLobSystemInstanceDictionary lobSystemInstDictionary = null;
                                LobSystemInstance lobInst = null;
                                Entity bdcEntity = null;

                                try
                                {
                                    lobSystemInstDictionary = ApplicationRegistry.GetLobSystemInstances();

                                    if (lobSystemInstDictionary != null && lobSystemInstDictionary.Count > 0 &&
                                         lobSystemInstDictionary.ContainsKey(currentBdcField.SystemInstanceName))
                                    {
                                        lobInst = lobSystemInstDictionary[currentBdcField.SystemInstanceName];

                                        if (lobInst != null)
                                        {
                                            NamedEntityDictionary lobEntityDictionary = lobInst.GetEntities();

                                            if (lobEntityDictionary != null && lobEntityDictionary.ContainsKey(currentBdcField.EntityName))
                                            {
                                                bdcEntity = lobEntityDictionary[currentBdcField.EntityName];
                                            }
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    strException = ex.Message;
                                }
                                #endregion

                                #region GET LOB RECORD
                                if (bdcEntity != null)
                                {
                                    IEntityInstance bdcEntityInst = null;

                                    try
                                    {
                                        // If decoding or FindSpecific fails, bdcEntityInst stays
                                        // null. The decode error is then replaced by the "no
                                        // records matched" message below, so the client sees only
                                        // that message.
                                        object[] identifiers = EntityInstanceIdEncoder.DecodeEntityInstanceId(encodedIdentifier);
                                        bdcEntityInst = bdcEntity.FindSpecific(identifiers, lobInst);
                                    }
                                    catch (Exception ex)
                                    {
                                        strException = "(SPMetadataUpdater Web Service Class) ERROR in decoding the encoded lob item key. Exception details : " + ex.Message + " ";
                                    }

                                    if (bdcEntityInst != null)
                                    {
                                        #region FIND PRIMARY IDENTIFIER FIELD
                                        // Only the entity's first identifier is used as the key.
                                        // Its name is stripped of the configured start and end tag
                                        // strings when both are present, and the result is the
                                        // field name used to read the value.
                                        Identifier PrimaryIdentifier = bdcEntityInst.Entity.GetIdentifiers()[0];

                                        IdentifierType bdcFieldType = PrimaryIdentifier.IdentifierType;
                                        string entityIdentifierFieldName = PrimaryIdentifier.Name;
                                        if (entityIdentifierFieldName.StartsWith(SPConstants.BDCConstants.IdentifierFieldTagStarts) &&
                                            entityIdentifierFieldName.EndsWith(SPConstants.BDCConstants.IdentifierFieldTagEnds))
                                        {
                                            entityIdentifierFieldName = entityIdentifierFieldName.Replace(SPConstants.BDCConstants.IdentifierFieldTagStarts, "")
                                                .Replace(SPConstants.BDCConstants.IdentifierFieldTagEnds, "");
                                        }
                                        #endregion

                                        lobDetails = new LobSystemDetails();
                                        lobDetails.PropertyFieldName = entityIdentifierFieldName;
                                        lobDetails.PropertyFieldKey = bdcEntityInst[entityIdentifierFieldName].ToString();
                                        // The key value is re-encoded and compared
                                        // case-insensitively with the input. On a match, the
                                        // record's fields are copied. Otherwise an error is
                                        // recorded that reports the identifier count, since only
                                        // one identifier value was re-encoded.
                                        lobDetails.EncodedPropertyFieldKey = EntityInstanceIdEncoder.EncodeEntityInstanceId(new object[] { bdcEntityInst[entityIdentifierFieldName] });

                                        if (string.Equals(lobDetails.EncodedPropertyFieldKey, encodedIdentifier, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            //Find all the fields in the LOB item
                                            foreach (Field lobItemField in bdcEntity.GetSpecificFinderView().Fields)
                                            {
                                                try
                                                {
                                                    // Each field of the specific finder view is added
                                                    // with its formatted value as a string. Fields that
                                                    // fail to format are skipped.
                                                    lobDetails.SecondaryBdcValues.Add(new SecondaryBdcDetails(lobItemField.Name, Convert.ToString(bdcEntityInst.GetFormatted(lobItemField))));
                                                }
                                                catch { }
                                            }
                                        }
                                        else
                                        {
                                            strException = "(SPMetadataUpdater Web Service Class) ERROR.. verifying the decoded format of the current LOB item failed. Identifier count : " + bdcEntityInst.Entity.GetIdentifierCount().ToString();
                                        }
                                    }
                                    else
                                    {
                                        strException = "(SPMetadataUpdater Web Service Class) ERROR: No records matched the search criteria";
                                    }
                                }
                                #endregion
                            }
                            catch (Exception ex)
                            {
                                strException = "(SPMetadataUpdater Web Service Class) ERROR in getting the associated information for the current LOB item. Exception details : " + ex.Message + " ";
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        strException = "(SPMetadataUpdater Web Service Class) ERROR while trying to open the specified web : " + url + " . Exception details : " + ex.Message + " ";
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors not handled by the inner catches, such as from the SPSite constructor,
                // are rethrown here with only their message.
                throw new SoapException(ex.Message, SoapException.ClientFaultCode);
            }

            if (!string.IsNullOrEmpty(strException))
            {
                throw new SoapException(strException, SoapException.ClientFaultCode);
            }

            return lobDetails;
        }

        #endregion

        #endregion

        #region Private Methods

        #region Helper Methods        

        /// <summary>
        /// Generate a new entity key for client edition sharepoint web service
        /// </summary>
        private string GetNewEntityKey()
        {
            // Fills a 16-byte buffer with random bytes, then writes the ASCII bytes of
            // VerifyServiceParity at the even indexes from 2 upward: character 0 at byte 2,
            // character 1 at byte 4, and so on. The buffer is returned as a GUID string.
            // VerifyServiceTicket reads bytes 2 to 12 back, so a ticket is recognised only when
            // those positions hold the constant.
            byte[] GuidData = new byte[16];
            Array.Clear(GuidData, 0, 16);

            Random rand = new Random();
            rand.NextBytes(GuidData);

            string strNewTokenKey = ServiceHeaderConstatns.VerifyServiceParity;
            byte[] tokenData = ASCIIEncoding.ASCII.GetBytes(strNewTokenKey);

            // Character n lands at index 2n + 2, so the constant can have at most seven characters
            // before the index passes 15.
            for (int iIndex = 0, iEnIndex = 2; iIndex < tokenData.Length; iIndex++, iEnIndex += 2)
            {
                GuidData[iEnIndex] = tokenData[iIndex];
            }

            // new Guid(byte[]) and ToByteArray use the same byte order, so the byte positions
            // survive the round trip through the GUID string.
            return new Guid(GuidData).ToString();
        }

        /// <summary>
        /// Verify the parity string passes by validating the key
        /// </summary>
        /// <param name="strRequestParity">Service Parity</param>
        private bool VerifyServiceParity(string strRequestParity)
        {
            // SoapOptimizer.ConvertToNormalString turns the header parity into plain text. A
            // conversion error becomes an InvalidRequestParity fault rather than false, and the
            // text must then equal ParityConstant exactly, with case.
            string strDeChipedString = "";

            try
            {
                strDeChipedString = SoapOptimizer.ConvertToNormalString(strRequestParity);
            }
            catch (Exception exc)
            {
                strDeChipedString = "";
                throw new SoapException(ExceptionConstatns.InvalidRequestParity + exc.Message, SoapException.ClientFaultCode);
            }

            return (string.Compare(strDeChipedString, ServiceHeaderConstatns.ParityConstant) == 0) ? true : false;
        }

        /// <summary>
        /// Check the service token given by the user
        /// </summary>
        /// <param name="strServiceTicket">Service ticket</param>
        private bool VerifyServiceTicket(string strServiceTicket)
        {
            // Parses the ticket as a GUID and copies bytes 2, 4, 6, 8, 10 and 12 into a six-byte
            // buffer. It reads them as ASCII and compares the result with VerifyServiceParity. All
            // six bytes are compared, so tickets verify only when that constant is exactly six
            // ASCII characters. A ticket that is not a GUID becomes an InvalidTicket fault rather
            // than false.
            Guid guidTicket = Guid.Empty;
            string strTicket = "";

            try
            {
                guidTicket = new Guid(strServiceTicket);

                byte[] origData = guidTicket.ToByteArray();

                byte[] DeTokenData = new byte[6];
                Array.Clear(DeTokenData, 0, 6);

                for (int iIndex = 2, iEnIndex = 0; iIndex <= 12; iIndex += 2, iEnIndex++)
                {
                    DeTokenData[iEnIndex] = origData[iIndex];
                }

                strTicket = ASCIIEncoding.ASCII.GetString(DeTokenData);
            }
            catch (Exception exc)
            {
                throw new SoapException(ExceptionConstatns.InvalidTicket + exc.Message, SoapException.ClientFaultCode);
            }

            return (string.Compare(strTicket, ServiceHeaderConstatns.VerifyServiceParity) == 0) ? true : false;
        }

        /// <summary>
        /// Helper method to read the token operation out of the request token key
        /// </summary>
        /// <param name="strRequestToken">Request token</param>
        private int ExtractRequestOperationFromRequestToken(string strRequestToken)
        {
            // Undoes XML name escaping in the token, takes the byte at index 2 as a position, and
            // returns the byte found at that position. The result is -1 when the token is null,
            // shorter than three bytes, or the position is past the end. Example: if index 2 holds
            // 5 and index 5 holds 18, the op code is 18.
            int bOffset = 2;
            int iOpNumber = -1;
            int iOpResult = -1;

            try
            {
                if (strRequestToken != null)
                {
                    byte[] strDecodedRequest = ASCIIEncoding.ASCII.GetBytes(XmlConvert.DecodeName(strRequestToken));

                    if (bOffset < strDecodedRequest.Length)
                    {
                        iOpNumber = strDecodedRequest[bOffset];

                        if (iOpNumber != -1 && iOpNumber < strDecodedRequest.Length)
                        {
                            iOpResult = strDecodedRequest[iOpNumber];
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                throw new SoapException(ExceptionConstatns.RequestOperationFetchError + exc.Message, SoapException.ClientFaultCode);
            }

            return iOpResult;
        }

        /// <summary>
        /// Verify the parity string given by the calling executable
        /// </summary>
        /// <param name="strRequestParity">updater parity</param>
        private bool VerifyRequestParity(string strRequestParity)
        {
            // Same conversion as VerifyServiceParity, but the text must equal
            // UpdaterParityConstant. A conversion error becomes an InvalidUpdaterHeader fault.
            string strDeChipedString = "";

            try
            {
                strDeChipedString = SoapOptimizer.ConvertToNormalString(strRequestParity);
            }
            catch (Exception exc)
            {
                strDeChipedString = "";
                throw new SoapException(ExceptionConstatns.InvalidUpdaterHeader + exc.Message, SoapException.ClientFaultCode);
            }

            return (string.Compare(strDeChipedString, ServiceHeaderConstatns.UpdaterParityConstant) == 0) ? true : false;
        }

        /// <summary>
        /// Returns true or throws; it never returns false. Checks run in this order: header
        /// present, ticket recognised, op code from RequestToken within MinIntrue..MaxIntrue, op
        /// code equal to UpdateOperation, and RequestParity matching. Both callers pass 1 and 31,
        /// the sum of all five SPMetadataUpdateType flags. Each failure has its own fault message.
        /// </summary>
        private bool VerifyUpdaterHeader(int UpdateOperation, int MinIntrue, int MaxIntrue)
        {
            if (UpdaterHeader != null)
            {
                if (UpdaterHeader.ServiceTicket != null && VerifyServiceTicket(UpdaterHeader.ServiceTicket))
                {
                    int requestOperation = ExtractRequestOperationFromRequestToken(UpdaterHeader.RequestToken);

                    if (requestOperation >= MinIntrue && requestOperation <= MaxIntrue)
                    {
                        if (requestOperation == UpdateOperation) //Compare the Op Code in the request token with the requested operation
                        {
                            if (UpdaterHeader.RequestParity != null && VerifyRequestParity(UpdaterHeader.RequestParity))
                            {
                                return true;
                            }
                            else
                            {
                                throw new SoapException(ExceptionConstatns.TokenMismatchUpdaterHeader, SoapException.ClientFaultCode);
                            }                            
                        }
                        else
                        {
                            throw new SoapException(ExceptionConstatns.PayloadMismatch, SoapException.ClientFaultCode);
                        }
                    }
                    else
                    {
                        throw new SoapException(ExceptionConstatns.OperationValueOutofRange, SoapException.ClientFaultCode);
                    }
                }
                else
                {
                    throw new SoapException(ExceptionConstatns.InvalidTicket, SoapException.ClientFaultCode);
                }
            }
            else
            {
                throw new SoapException(ExceptionConstatns.InvalidSPUpdaterHeader, SoapException.ClientFaultCode);
            }
        }

        /// <summary>
        /// Helper method to verify the fetch request parity
        /// </summary>
        private bool VerifyFetchRequestParity(string strRequestParity)
        {
            // Same conversion as VerifyServiceParity, but the text must equal
            // FetchRequestParityConstant. A conversion error becomes an InvalidFetcherHeader
            // fault.
            string strDeChipedString = "";

            try
            {
                strDeChipedString = SoapOptimizer.ConvertToNormalString(strRequestParity);
            }
            catch (Exception exc)
            {
                strDeChipedString = "";
                throw new SoapException(ExceptionConstatns.InvalidFetcherHeader + exc.Message, SoapException.ClientFaultCode);
            }

            return (string.Compare(strDeChipedString, ServiceHeaderConstatns.FetchRequestParityConstant) == 0) ? true : false;
        }

        /// <summary>
        /// Returns true or throws. It checks that the header is present, then the ticket, then
        /// FetchRequestParity. A missing header raises the
        /// CatchAllAudienceMigrationFetcherHeaderException fault.
        /// </summary>
        private bool VerifyFetcherHeader()
        {
            if (FetcherHeader != null)
            {
                if (FetcherHeader.ServiceTicket != null && VerifyServiceTicket(FetcherHeader.ServiceTicket))
                {
                    if (FetcherHeader.FetchRequestParity != null && VerifyFetchRequestParity(FetcherHeader.FetchRequestParity))
                    {
                        return true;
                    }
                    else
                    {
                        throw new SoapException(ExceptionConstatns.TokenMismatchFetcherHeader, SoapException.ClientFaultCode);
                    }
                }
                else
                {
                    throw new SoapException(ExceptionConstatns.InvalidTicket, SoapException.ClientFaultCode);
                }
            }
            else
            {
                throw new SoapException(ExceptionConstatns.CatchAllAudienceMigrationFetcherHeaderException, SoapException.ClientFaultCode);
            }
        }

        /// <summary>
        /// Examples: "42" gives 42, while "abc", "" or null give -1. An input of "-1" cannot be
        /// told apart from no value, so callers treat it as no user given.
        /// </summary>
        private void TryParseIntValue(string strIntValue, out int intParsedValue)
        {
            if (!int.TryParse(strIntValue, out intParsedValue))
            {
                intParsedValue = -1;
            }
        }

        #endregion

        #endregion

        #region Sub Classes       

        #region Two-stage Web Service Classes

        /// <summary>
        /// Request payload for the update methods. The four flag and enum fields serialise as child
        /// elements and the rest as XML attributes. The update methods overwrite Created and
        /// Modified in place during UTC conversion.
        /// </summary>
        [System.Xml.Serialization.XmlTypeAttribute(TypeName = "SPMetadataUpdateDetails", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        [Serializable]
        public class SPMetadataUpdateDetails
        {
            [System.Xml.Serialization.XmlElementAttribute]
            public SPMetadataUpdateType UpdateType;
            [System.Xml.Serialization.XmlElementAttribute]
            public SPSystemDateUpdateType SystemDateUpdateType;
            [System.Xml.Serialization.XmlElementAttribute]
            public SPSystemUserUpdateType SystemUserUpdateType;
            [System.Xml.Serialization.XmlElementAttribute]
            public SPContentApprovalStatusType ApprovalStatusType;

            /// <summary>
            /// DateTime.MinValue here means not supplied; where the value is used, it is replaced
            /// by the current time.
            /// </summary>
            [System.Xml.Serialization.XmlAttribute]
            public DateTime Created;
            [System.Xml.Serialization.XmlAttribute]
            public DateTime Modified;
            /// <summary>
            /// User ids as decimal strings, looked up in the web's AllUsers. Null or unparsable
            /// values count as -1 through TryParseIntValue.
            /// </summary>
            [System.Xml.Serialization.XmlAttribute]
            public string CreatedBy;
            [System.Xml.Serialization.XmlAttribute]
            public string ModifiedBy;
            [System.Xml.Serialization.XmlAttribute]
            public string Comment;
            [System.Xml.Serialization.XmlAttribute]
            public bool IsFolder;
            /// <summary>
            /// SuppressVersion selects the save call in UpdateListItemSystemMetadata and triggers
            /// the moderation write-back in AddOrUpdateListItem and UpdateListItemSystemMetadata.
            /// </summary>
            [System.Xml.Serialization.XmlAttribute]
            public bool SuppressVersion;
            [System.Xml.Serialization.XmlAttribute]
            public bool AllowUnsafeUpdates;
            /// <summary>
            /// Local by default, so dates are converted from UTC to the web's time zone only when
            /// the client explicitly sends Utc.
            /// </summary>
            [System.Xml.Serialization.XmlAttribute]
            public DateTimeKind CreatedKind = DateTimeKind.Local;
            [System.Xml.Serialization.XmlAttribute]
            public DateTimeKind ModifiedKind = DateTimeKind.Local;
        }

        /// <summary>
        /// Result of GetLobRecordByID. It holds the primary identifier's field name, the key as
        /// text and in encoded form, and every specific-finder field as a name and formatted value
        /// under SecondaryBdcValues/BdcValue.
        /// </summary>
        [System.Xml.Serialization.XmlTypeAttribute(TypeName = "LobSystemDetails", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        [Serializable]
        public class LobSystemDetails
        {
            [System.Xml.Serialization.XmlElementAttribute]
            public string PropertyFieldName;
            [System.Xml.Serialization.XmlElementAttribute]
            public string PropertyFieldKey;
            [System.Xml.Serialization.XmlElementAttribute]
            public string EncodedPropertyFieldKey;
            [System.Xml.Serialization.XmlArray("SecondaryBdcValues")]
            [System.Xml.Serialization.XmlArrayItem("BdcValue")]
            public List<SecondaryBdcDetails> SecondaryBdcValues = new List<SecondaryBdcDetails>();
        }

        [System.Xml.Serialization.XmlTypeAttribute(TypeName = "SecondaryBdcDetails", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        [Serializable]
        public class SecondaryBdcDetails
        {
            /// <summary>
            /// XmlSerializer needs this public parameterless constructor. The internal one fills
            /// both fields when GetLobRecordByID builds results.
            /// </summary>
            public SecondaryBdcDetails()
            { }

            internal SecondaryBdcDetails(string lobFieldName, string lobFieldValue)
            {
                this.SecondaryBdcFieldName = lobFieldName;
                this.SecondaryBdcFieldValue = lobFieldValue;
            }
            [System.Xml.Serialization.XmlElementAttribute]
            public string SecondaryBdcFieldName;
            [System.Xml.Serialization.XmlElementAttribute]
            public string SecondaryBdcFieldValue;
        }

        [System.Xml.Serialization.XmlTypeAttribute(TypeName = "SPGlobalAudience", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        [Serializable]
        public class SPGlobalAudience
        {
            /// <summary>
            /// XmlSerializer needs this public parameterless constructor. The internal one is used
            /// by GetGlobalAudiences.
            /// </summary>
            public SPGlobalAudience()
            { }

            internal SPGlobalAudience(string audName, string audID)
            {
                this.AudienceName = audName;
                this.AudienceID = audID;
            }
            [System.Xml.Serialization.XmlElementAttribute]
            public string AudienceName;
            [System.Xml.Serialization.XmlElementAttribute]
            public string AudienceID;
        }


        /// <summary>
        /// The values 0 to 4, in this order, are cast directly to SPModerationStatusType.
        /// Reordering the members would change the status written to items.
        /// </summary>
        [System.Xml.Serialization.XmlTypeAttribute(TypeName = "SPContentApprovalStatusType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        [Serializable]
        public enum SPContentApprovalStatusType
        {
            [System.Xml.Serialization.XmlEnumAttribute(Name = "Approved")]
            Approved,
            [System.Xml.Serialization.XmlEnumAttribute(Name = "Denied")]
            Denied,
            [System.Xml.Serialization.XmlEnumAttribute(Name = "Pending")]
            Pending,
            [System.Xml.Serialization.XmlEnumAttribute(Name = "Draft")]
            Draft,
            [System.Xml.Serialization.XmlEnumAttribute(Name = "Scheduled")]
            Scheduled
        }

        /// <summary>
        /// UpdateNone is 1, not 0, so it is a real bit. Checks such as UpdateType == UpdateNone
        /// match only when no other flag is set. All five flags together make 31, the upper bound
        /// VerifyUpdaterHeader accepts.
        /// </summary>
        [System.Xml.Serialization.XmlTypeAttribute(TypeName = "SPMetadataUpdateType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        [Serializable]
        [Flags]
        public enum SPMetadataUpdateType
        {
            [System.Xml.Serialization.XmlEnumAttribute(Name = "UpdateNone")]
            UpdateNone = 1,
            [System.Xml.Serialization.XmlEnumAttribute(Name = "UpdateSystemDates")]
            UpdateSystemDates = 2,
            [System.Xml.Serialization.XmlEnumAttribute(Name = "UpdateSystemUsers")]
            UpdateSystemUsers = 4,
            [System.Xml.Serialization.XmlEnumAttribute(Name = "PersistSystemUsers")]
            PersistSystemUsers = 8,
            [System.Xml.Serialization.XmlEnumAttribute(Name = "UpdateApprovalStatus")]
            UpdateApprovalStatus = 16
        }

        [System.Xml.Serialization.XmlTypeAttribute(TypeName = "SPSystemDateUpdateType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        [Serializable]
        [Flags]
        public enum SPSystemDateUpdateType
        {
            /// <summary>
            /// The two flags combine freely; 3 updates both created and modified.
            /// </summary>
            [System.Xml.Serialization.XmlEnumAttribute(Name = "UpdateCreated")]
            UpdateCreated = 1,
            [System.Xml.Serialization.XmlEnumAttribute(Name = "UpdateLastModified")]
            UpdateLastModified = 2
        }

        [System.Xml.Serialization.XmlTypeAttribute(TypeName = "SPSystemUserUpdateType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        [Serializable]
        [Flags]
        public enum SPSystemUserUpdateType
        {
            /// <summary>
            /// The two flags combine freely; 3 requests both author and editor.
            /// </summary>
            [System.Xml.Serialization.XmlEnumAttribute(Name = "UpdateCreatedBy")]
            UpdateCreatedBy = 1,
            [System.Xml.Serialization.XmlEnumAttribute(Name = "UpdateLastModifiedBy")]
            UpdateLastModifiedBy = 2
        }

        #endregion

        #endregion

        #region Constructor

        /// <summary>
        /// ASMX needs a public parameterless constructor to create the instance for each request.
        /// </summary>
        public SPMetadataUpdaterService() { }

        #endregion
    }
}
