using Microsoft.BusinessData.Infrastructure;
using Microsoft.BusinessData.MetadataModel;
using Microsoft.BusinessData.MetadataModel.Collections;
using Microsoft.BusinessData.Runtime;
using Microsoft.Office.DocumentManagement;
using Microsoft.Office.DocumentManagement.DocumentSets;
using Microsoft.Office.RecordsManagement.RecordsRepository;
using Microsoft.Office.Server.Audience;
using Microsoft.Office.Server.UserProfiles;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.BusinessData.Infrastructure;
using Microsoft.SharePoint.BusinessData.Runtime;
using Microsoft.SharePoint.BusinessData.SharedService;
using Microsoft.SharePoint.Meetings;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.SharePoint.Taxonomy.OM.CodeBehind;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.Serialization;
using Pelvera.XPlica.Services15;
using DatabaseBackedMetadataCatalog = Microsoft.SharePoint.BusinessData.MetadataModel.DatabaseBackedMetadataCatalog;

namespace Pelvera.XPlica.Services14
{
    [System.Web.Services.WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    [System.Web.Services.WebService(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class SPMetadataUpdaterService : System.Web.Services.WebService
    {
        /// <summary>
        /// Bound to the SOAP header of Verify with InOut direction, so the ticket Verify writes
        /// into it travels back to the client in the response header; Verify is the only method
        /// that reads it.
        /// </summary>
        public SPServiceHeader ServiceHeader;
        /// <summary>
        /// Filled from the incoming header on methods marked with SoapHeader("UpdaterHeader");
        /// OMReadAndVerifyUpdaterHeader reads its ServiceTicket, RequestToken and RequestParity and
        /// raises a client fault when the header is null.
        /// </summary>
        public SPMetadataUpdaterHeader UpdaterHeader;
        /// <summary>
        /// Filled from the incoming header on methods marked with SoapHeader("FetcherHeader");
        /// OMReadAndVerifyFetcherHeader reads its ServiceTicket and FetchRequestParity and raises a
        /// client fault when the header is null.
        /// </summary>
        public SPMetadataFetcherHeader FetcherHeader;

        /// <summary>
        /// Handshake step that comes before the metadata calls. It validates the caller's parity
        /// string and protocol version and, when a SharePoint web context is available, writes a
        /// fresh ticket into the header and returns true. It returns false with an empty ticket
        /// when no web context can be read, and throws for a missing header, a bad or missing
        /// parity, or an unsupported version.
        /// </summary>
        [SoapHeader("ServiceHeader", Direction = SoapHeaderDirection.InOut)]
        [System.Web.Services.WebMethod]
        public bool Verify()
        {
            // Stays false unless SPContext yields a web; both the return value and the issued
            // ticket depend only on that.
            bool hasPrivilege = false;

            if (ServiceHeader != null)
            {
                // Cleared before any check, so every outcome other than success leaves an empty
                // ticket in the InOut header instead of echoing back whatever the client sent.
                ServiceHeader.ServiceTicket = string.Empty;

                // A null parity takes the else branch and yields the bad-parity fault. A parity
                // that cannot be decoded makes DecodeServiceParity throw its own fault, so a false
                // result here only means the text decoded to a different value.
                if (ServiceHeader.ServiceParity != null && DecodeServiceParity(ServiceHeader.ServiceParity))
                {
                    // The version is checked only after parity passes and must equal one of the
                    // two accepted version constants; a null version counts as a mismatch.
                    if (ServiceHeader.ServiceVersion == null || (ServiceHeader.ServiceVersion != Constants.XPlicaWSVersion1 && ServiceHeader.ServiceVersion != Constants.XPlicaWSVersion2))
                    {
                        // SoapHeaderException marks this as a header problem rather than a body
                        // problem, while the fault code still blames the client.
                        throw new SoapHeaderException(Constants.XPlicaWSVersionMismatch, SoapException.ClientFaultCode);
                    }

                    SPWeb currentSPWeb = null;
                    // SPContext.Current is null outside a SharePoint request, so reading Web can
                    // throw; the catch turns any such failure into a false result instead of a
                    // fault.
                    try
                    {
                        currentSPWeb = SPContext.Current.Web;
                        if (currentSPWeb != null)
                        {
                            hasPrivilege = true;
                        }
                        else
                        {
                            hasPrivilege = false;
                        }
                    }
                    catch (Exception)
                    {
                        hasPrivilege = false;
                    }
                    finally
                    {
                        // Only the local reference is dropped; the context web belongs to the
                        // request and is not disposed here.
                        currentSPWeb = null;
                    }

                    if (hasPrivilege)
                    {
                        // The ticket is generated only for a privileged call, and it is what
                        // ReadAndVerifyServiceTicket later decodes when the updater or fetcher
                        // header comes back.
                        ServiceHeader.ServiceTicket = GenerateServiceTicket();
                    }
                }
                else
                {
                    throw new SoapException(Constants.XPlicaServiceBadParity, SoapException.ClientFaultCode);
                }
            }
            else
            {
                // With no header at all, a blank header object with empty ticket, parity and
                // version is assigned before the null-header fault is raised.
                ServiceHeader = new SPServiceHeader();
                ServiceHeader.ServiceTicket = string.Empty;
                ServiceHeader.ServiceParity = string.Empty;
                ServiceHeader.ServiceVersion = string.Empty;

                throw new SoapException(Constants.XPlicaServiceNullHeader, SoapException.ClientFaultCode);
            }

            // Reached only when parity and version both passed; true means a ticket was issued.
            return hasPrivilege;
        }

        /// <summary>
        /// Returns every version of the item at fileUrl as a version label plus the internal name
        /// and text value of each field that has a value in that version. Errors never become
        /// faults here: they are written into errorMessage, and the caller gets whatever versions
        /// were collected around the failure.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public List<VersionStack> GetVersions(string fileUrl, out string errorMessage)
        {
            // Starts empty and is returned even when errorMessage is set, so callers must look at
            // errorMessage to tell "no versions" from "lookup failed".
            List<VersionStack> versionStackList = new List<VersionStack>();
            errorMessage = string.Empty;
            using (SPSite _Site = SPContext.Current.Site)
            {
                using (SPWeb _Web = _Site.OpenWeb())
                {
                    try
                    {
                        // If the URL does not resolve, or GetListItem gives null so that reading
                        // Versions throws, control jumps to the outer catch and the list comes
                        // back empty with a version-loop message.
                        SPListItem _CurrentListItem = _Web.GetListItem(fileUrl);
                        // Versions are visited in the collection's own order, and each one becomes
                        // at most one VersionStack.
                        foreach (SPListItemVersion _SPListItemVersion in _CurrentListItem.Versions)
                        {
                            VersionStack _VersionStack = new VersionStack();
                            List<StackDictionary> metadataStack = new List<StackDictionary>();
                            // Per-version guard: a failure on any field drops that whole version,
                            // because its VersionStack is only added after all fields are read,
                            // and the loop then continues with the next version.
                            try
                            {
                                foreach (SPField _SPField in _SPListItemVersion.Fields)
                                {
                                    StackDictionary _StackDictionary = new StackDictionary();
                                    string strValue = string.Empty;
                                    // Fields whose value is null in this version are left out
                                    // entirely, so metadataTable lists only fields that carry a
                                    // value and its length can differ from version to version; an
                                    // empty string is still kept.
                                    if (_SPListItemVersion[_SPField.InternalName] != null)
                                    {
                                        // User fields hold lookup text of the form id;#display
                                        // name, so GetFieldValue parses that text into an
                                        // SPFieldUserValue and the user's login name is returned
                                        // instead of the raw lookup text.
                                        if (_SPField.Type == SPFieldType.User)
                                        {
                                            string strUserID = _SPListItemVersion[_SPField.InternalName].ToString();
                                            if (!string.IsNullOrEmpty(strUserID))
                                            {
                                                var userField = (SPFieldUser)_SPField;
                                                var fieldValue = (SPFieldUserValue)_SPField.GetFieldValue(strUserID);
                                                strValue = fieldValue.User.LoginName;
                                            }
                                            else
                                            {
                                                strValue = string.Empty;
                                            }
                                        }
                                        else
                                        {
                                            // Every other field type goes through ToString, so the
                                            // text depends on the stored object's type; a DateTime
                                            // value, for example, is formatted with the server's
                                            // current culture.
                                            strValue = _SPListItemVersion[_SPField.InternalName].ToString();
                                        }
                                        // Entries carry the internal name, the same key used to
                                        // read the value from the version.
                                        _StackDictionary.fieldName = _SPField.InternalName;
                                        _StackDictionary.value = strValue;
                                        metadataStack.Add(_StackDictionary);
                                    }
                                }
                                // VersionLabel is the label SharePoint shows for the version, such
                                // as 1.0 or 2.3.
                                _VersionStack.versionID = _SPListItemVersion.VersionLabel;
                                _VersionStack.metadataTable = metadataStack;
                                versionStackList.Add(_VersionStack);

                            }
                            catch (Exception ex)
                            {
                                // Assigned, not appended: when several versions fail, only the
                                // last failure's message survives.
                                errorMessage = Constants.XPlicaServicefieldLoop + ex.Message + Constants.XPlicaServiceErrorSeperator;
                            }
                        }
                    }
                    catch (Exception exOut)
                    {
                        // Also assigned, so an outer failure replaces any per-version message
                        // recorded earlier.
                        errorMessage = Constants.XPlicaServiceVersionLoop + exOut.Message + Constants.XPlicaServiceErrorSeperator;
                    }
                }
            }

            return versionStackList;
        }

        /// <summary>
        /// Rewrites system metadata of one folder or file, chosen by details.IsFolder. Each part
        /// runs only when its flag is set in details.UpdateType: UpdateSystemDates covers Created,
        /// Modified and the discussion date; UpdateSystemUsers covers Created By and Modified By;
        /// PersistSystemUsers keeps a given editor on file updates; and UpdateApprovalStatus sets
        /// moderation status and comment. The updater header must pass OMReadAndVerifyUpdaterHeader
        /// for exactly this UpdateType before anything is touched, and failures are reported as
        /// SoapExceptions.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public void UpdateSystemMetadata(string itemUrl, SPMetadataUpdateDetails details)
        {
            // The context web is used directly and not disposed; a null web makes the method do
            // nothing after the header check.
            SPWeb web = SPContext.Current.Web;
            SPFile fileObject = null;
            SPFolder folderObject = null;
            SPListItem item = null;
            // Collects progress markers along the file path; when the general catch fires, the
            // trail is appended to the fault text to show how far the update got.
            string errorString = string.Empty;
            SPRegionalSettings webRegionalSettings = null;
            SPTimeZone webTimeZone = null;
            SPList parentList = null;
            // Copied into a local because the finally block of the file path needs it after item
            // and fileObject have been cleared.
            bool isFilePublishNeeded = details.IsFilePublishNeeded;

            errorString += Constants.XPlicaServiceUpdateSystemMetadata;
            // The verifier takes UpdateType as an int and demands a header token byte that lies
            // between UpdateNone (1) and the OR of all five flags (1+2+4+8+16 = 31) and equals
            // that int exactly. For example, UpdateSystemDates|UpdateSystemUsers is 6, so the
            // token must carry 6. The verifier returns true or throws, so the body runs whenever
            // no fault was raised.
            if (OMReadAndVerifyUpdaterHeader((int)details.UpdateType, (int)SPMetadataUpdateType.UpdateNone,
                (int)(SPMetadataUpdateType.UpdateNone | SPMetadataUpdateType.UpdateSystemDates | SPMetadataUpdateType.UpdateSystemUsers | SPMetadataUpdateType.PersistSystemUsers | SPMetadataUpdateType.UpdateApprovalStatus)))
            {
                if (web != null)
                {
                    #region Time zone correction block

                    // Runs before both the folder and file branches and rewrites the dates inside
                    // details in place, so every later assignment from details.Created, Modified
                    // or DiscussionLastUpdated already uses web-local time.
                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                    {
                        webRegionalSettings = web.RegionalSettings;
                        webTimeZone = webRegionalSettings.TimeZone;

                        #region Created time zone correction

                        // Only dates marked Utc (the default for a fresh SPMetadataUpdateDetails)
                        // and actually requested are converted; DateTime.MinValue means no date
                        // was sent and becomes the server's DateTime.Now without conversion. For
                        // example, 10:00 UTC becomes 11:00 for a web whose regional zone is one
                        // hour ahead.
                        if (details.CreatedKind == SPSystemDateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                        {
                            try
                            {
                                details.Created = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : webTimeZone.UTCToLocalTime(details.Created);
                            }
                            catch (Exception)
                            {
                                // A failed conversion falls back to the current time instead of
                                // aborting the update.
                                details.Created = DateTime.Now;
                            }
                        }

                        #endregion

                        #region Last modified time zone correction

                        // Same rule for Modified: converted only when marked Utc and requested,
                        // while MinValue or a failed conversion gives DateTime.Now.
                        if (details.ModifiedKind == SPSystemDateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                        {
                            try
                            {
                                details.Modified = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : webTimeZone.UTCToLocalTime(details.Modified);
                            }
                            catch (Exception)
                            {
                                details.Modified = DateTime.Now;
                            }
                        }

                        #endregion

                        #region Discussion last updated time zone correction

                        // Same rule for the discussion last-updated date, which is written later
                        // only when the parent list is a discussion board.
                        if (details.DiscussionLastUpdatedKind == SPSystemDateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                        {
                            try
                            {
                                details.DiscussionLastUpdated = details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : webTimeZone.UTCToLocalTime(details.DiscussionLastUpdated);
                            }
                            catch (Exception)
                            {
                                details.DiscussionLastUpdated = DateTime.Now;
                            }
                        }

                        #endregion
                    }
                    #endregion

                    // Folder path: the folder's list item is updated field by field, saved with
                    // UpdateOverwriteVersion, and then optionally given an approval status.
                    if (details.IsFolder)
                    {
                        // Defaults used whenever no usable user or date is supplied; the restore
                        // block in the approval section writes these same locals back after Update
                        // has stamped the item.
                        SPUser createdby = web.CurrentUser, modifiedby = web.CurrentUser;
                        DateTime created = DateTime.Now, modified = DateTime.Now, discussionUpdated = DateTime.Now;
                        // -1 is the "no usable id" marker that TryParseAndFallback produces.
                        int createdbyid = -1, modifiedbyid = -1;
                        // Tracks whether any field was assigned. It decides whether
                        // UpdateOverwriteVersion runs and, in the Pending/Scheduled case, whether
                        // the approval save uses SystemUpdate or Update.
                        bool updateNeeded = false;

                        // If the folder has no list item, item stays null and any later member
                        // access on it throws.
                        folderObject = web.GetFolder(itemUrl);
                        if (folderObject != null)
                        {
                            item = folderObject.Item;
                        }

                        if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                        {
                            try
                            {
                                #region Update system dates

                                if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                {
                                    // The MinValue test repeats here because dates whose kind is
                                    // Local or Unspecified skip the time zone block and can still
                                    // arrive as MinValue.
                                    created = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                                    item[Constants.XPlicaServiceCreated] = created;
                                    updateNeeded = true;
                                }
                                if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                {
                                    modified = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                                    item[Constants.XPlicaServiceModified] = modified;
                                    updateNeeded = true;
                                }
                                if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                {
                                    discussionUpdated = details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.DiscussionLastUpdated;
                                    // The date is computed for every list but stored only on
                                    // discussion boards; elsewhere it neither changes the item nor
                                    // sets updateNeeded.
                                    if (item.ParentList.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                    {
                                        item[Constants.XPlicaServiceDiscussionLastUpdated] = discussionUpdated;
                                        updateNeeded = true;
                                    }
                                }

                                #endregion
                            }
                            catch (Exception exDate)
                            {
                                // Assignments made so far stay in memory only; nothing is saved
                                // once this fault is thrown.
                                throw new SoapException(Constants.XPlicaServiceSysDateExplan + exDate.Message, SoapException.ClientFaultCode);
                            }
                        }

                        if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                        {
                            #region Update system users

                            try
                            {
                                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                {
                                    try
                                    {
                                        #region created by id assignment block

                                        if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                        {
                                            if (details.CreatedBy != null)
                                            {
                                                // Turns the CreatedBy text into a user id. "15"
                                                // gives 15 and a lookup of user 15 below, while
                                                // "abc", an empty string, or a null that skips this
                                                // call all leave -1 and select the calling user.
                                                TryParseAndFallback(details.CreatedBy, out createdbyid);
                                            }

                                            if (createdbyid != -1)
                                            {
                                                // If GetByID throws for an id with no user, the
                                                // catch below also falls back to the calling user.
                                                createdby = web.AllUsers.GetByID(createdbyid);
                                            }
                                            else
                                            {
                                                createdby = web.CurrentUser;
                                            }
                                        }
                                        else
                                        {
                                            createdby = web.CurrentUser;
                                        }

                                        #endregion
                                    }
                                    catch (Exception)
                                    {
                                        createdby = web.CurrentUser;
                                    }
                                    finally
                                    {
                                        // The finally block writes the field on every path, so
                                        // requesting UpdateCreatedBy always sets Created By, to
                                        // the calling user at worst.
                                        item[Constants.XPlicaServiceCreatedBy] = createdby;
                                        updateNeeded = true;
                                    }
                                }

                                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                {
                                    try
                                    {
                                        #region modified by id assignment block

                                        if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                        {
                                            if (details.ModifiedBy != null)
                                            {
                                                // Same parsing rule for ModifiedBy: only a numeric
                                                // string selects a specific user id.
                                                TryParseAndFallback(details.ModifiedBy, out modifiedbyid);
                                            }

                                            if (modifiedbyid != -1)
                                            {
                                                modifiedby = web.AllUsers.GetByID(modifiedbyid);
                                            }
                                            else
                                            {
                                                modifiedby = web.CurrentUser;
                                            }
                                        }
                                        else
                                        {
                                            modifiedby = web.CurrentUser;
                                        }

                                        #endregion
                                    }
                                    catch (Exception)
                                    {
                                        modifiedby = web.CurrentUser;
                                    }
                                    finally
                                    {
                                        // As with Created By, Modified By is written on every path
                                        // once UpdateLastModifiedBy is requested.
                                        item[Constants.XPlicaServiceModifiedBy] = modifiedby;
                                        updateNeeded = true;
                                    }
                                }
                            }
                            catch (Exception exUser)
                            {
                                // Only failures outside the per-field fallbacks, such as an
                                // indexer assignment inside the finally blocks, reach this catch.
                                throw new SoapException(Constants.XPlicaServiceSysUserExplan + exUser.Message, SoapException.ClientFaultCode);
                            }

                            #endregion
                        }
                        if (updateNeeded)
                        {
                            // UpdateOverwriteVersion saves the assigned dates and users without
                            // adding a version, so the folder keeps its current version label.
                            item.UpdateOverwriteVersion();
                        }

                        // Runs after the system fields have been saved; its own save happens
                        // inside the branches below.
                        if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                        {
                            #region approval process

                            switch (details.ApprovalStatusType)
                            {
                                // Pending and Scheduled set comment and status. When system fields
                                // were already saved, SystemUpdate keeps them as written;
                                // otherwise a normal Update is used. The casts rely on
                                // SPContentApprovalStatusType having the same numeric values as
                                // SPModerationStatusType.
                                case SPContentApprovalStatusType.Pending:
                                case SPContentApprovalStatusType.Scheduled:
                                    {
                                        #region pending / scheduled block

                                        // Lists without content approval give no moderation
                                        // information, and then the status request is silently
                                        // ignored.
                                        if (item.ModerationInformation != null)
                                        {
                                            item.ModerationInformation.Comment = details.Comment;
                                            item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                            if (updateNeeded)
                                            {
                                                item.SystemUpdate();
                                            }
                                            else
                                            {
                                                item.Update();
                                            }
                                        }

                                        break;

                                        #endregion
                                    }
                                case SPContentApprovalStatusType.Draft: // This case will not arise because folder status cannot be namely draft or approved. So fall back to default
                                // Approved, Denied, Draft and any out-of-range value land here.
                                // Update stamps the item with the current time and user, so the
                                // dates and users chosen earlier are written again afterwards and
                                // saved with SystemUpdate, which leaves them as set.
                                default:
                                    {
                                        #region draft / unknown block

                                        if (item.ModerationInformation != null)
                                        {
                                            item.ModerationInformation.Comment = details.Comment;
                                            item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                            item.Update();
                                        }

                                        // Reset so that only the restore steps below decide
                                        // whether the second save runs.
                                        updateNeeded = false;

                                        if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                                        {
                                            #region restore system dates

                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                            {
                                                // Restores from the locals computed in the first
                                                // pass rather than from details, so both saves store
                                                // identical values.
                                                item[Constants.XPlicaServiceCreated] = created;
                                                updateNeeded = true;
                                            }
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                            {
                                                item[Constants.XPlicaServiceModified] = modified;
                                                updateNeeded = true;
                                            }
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                            {
                                                if (item.ParentList.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                                {
                                                    item[Constants.XPlicaServiceDiscussionLastUpdated] = discussionUpdated;
                                                    updateNeeded = true;
                                                }
                                            }

                                            #endregion
                                        }

                                        if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                                        {
                                            #region restore system users

                                            try
                                            {
                                                // Created By and Modified By are written back from
                                                // the locals resolved in the first pass.
                                                item[Constants.XPlicaServiceCreatedBy] = createdby;
                                                item[Constants.XPlicaServiceModifiedBy] = modifiedby;
                                                updateNeeded = true;
                                            }
                                            catch (Exception exUser)
                                            {
                                                throw new SoapException(Constants.XPlicaServiceSysUserExplan + exUser.Message, SoapException.ClientFaultCode);
                                            }

                                            #endregion
                                        }
                                        if (updateNeeded)
                                        {
                                            if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                                            {
                                                if (item.ModerationInformation != null)
                                                {
                                                    item.ModerationInformation.Comment = details.Comment;
                                                }
                                            }
                                            // SystemUpdate stores the restored values without
                                            // stamping Modified or Editor again and without a new
                                            // version.
                                            item.SystemUpdate();
                                        }

                                        break;

                                        #endregion
                                    }
                            }

                            #endregion
                        }
                    }
                    else
                    {
                        // File path when UpdateSystemUsers is set: instead of editing the existing
                        // item, a new file is added at itemUrl with the chosen author and editor.
                        // Dates from details are not used on this path; both times are the current
                        // UTC time.
                        if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers && details.IsFolder == false)
                        {
                            #region new version upload with system dates and users

                            SPUser createdByUser, modifiedByUser;
                            // Both default to the calling user; each is replaced only when its
                            // flag is set and the supplied text parses to an id.
                            createdByUser = modifiedByUser = web.CurrentUser;
                            int createdBy = -1, modifiedBy = -1;

                            try
                            {
                                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                {
                                    #region created by id assignment

                                    if (details.CreatedBy != null)
                                    {
                                        TryParseAndFallback(details.CreatedBy, out createdBy);
                                    }

                                    // Unlike the folder path there is no per-user catch, so an id
                                    // that GetByID cannot resolve aborts with the system-user
                                    // fault.
                                    if (createdBy != -1)
                                    {
                                        createdByUser = web.AllUsers.GetByID(createdBy);
                                    }

                                    #endregion
                                }

                                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                {
                                    #region modified by id assignment

                                    if (details.ModifiedBy != null)
                                    {
                                        TryParseAndFallback(details.ModifiedBy, out modifiedBy);
                                    }

                                    if (modifiedBy != -1)
                                    {
                                        modifiedByUser = web.AllUsers.GetByID(modifiedBy);
                                    }

                                    #endregion
                                }

                                // Adds zero bytes of content, with the resolved users and the
                                // current UTC time as both created and modified time.
                                web.Files.Add(itemUrl, new byte[0], createdByUser, modifiedByUser, DateTime.Now.ToUniversalTime(), DateTime.Now.ToUniversalTime());
                            }
                            catch (Exception exUser)
                            {
                                throw new SoapException(Constants.XPlicaServiceSysUserExplan + exUser.Message, SoapException.ClientFaultCode);
                            }

                            #endregion
                        }
                        else
                        {
                            #region normal coarse metadata update

                            // Coarse update of an existing file: one of several sub-paths is
                            // chosen from the UpdateType flags, and any failure is reported
                            // together with the marker trail in errorString.
                            try
                            {
                                if (details.IsFolder)
                                {
                                    folderObject = web.GetFolder(itemUrl);
                                    if (folderObject != null)
                                    {
                                        item = folderObject.Item;
                                        parentList = item.ParentList;
                                        if (isFilePublishNeeded)
                                        {
                                            parentList.EnableMinorVersions = false;
                                            parentList.Update();
                                        }
                                    }
                                }
                                else
                                {
                                    // Markers are appended before and after each access so the
                                    // fault message shows which access failed.
                                    errorString += Constants.XPlicaServiceSPFileLines;
                                    // A file or item that cannot be resolved makes the following
                                    // accesses throw into the general catch, whose text then says
                                    // whether item had been set.
                                    fileObject = web.GetFile(itemUrl);
                                    if (fileObject != null)
                                    {
                                        errorString += Constants.XPlicaServiceItemProperty;
                                        item = fileObject.Item;
                                        errorString += Constants.XPlicaServiceListProperty;
                                        parentList = item.ParentList;
                                        errorString += Constants.XPlicaFileIfTrue;
                                        // With IsFilePublishNeeded, the list's minor versions are
                                        // turned off before the item is saved; the finally block
                                        // below sets EnableMinorVersions back to true and saves
                                        // the list again.
                                        if (isFilePublishNeeded)
                                        {
                                            parentList.EnableMinorVersions = false;
                                            parentList.Update();
                                            errorString += Constants.XPlicaFileAfterPublish;
                                        }
                                    }
                                }

                                // Nothing more happens when no item was found, although the
                                // finally block still runs.
                                if (item != null)
                                {
                                    // Sub-path for approval status combined with system dates on a
                                    // file; all other flag combinations are handled in the else
                                    // branch.
                                    if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus &&
                                        (details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates &&
                                        details.IsFolder == false)
                                    {
                                        #region process with approval status


                                        // modifiedBy stays -1, and the editor is left alone,
                                        // unless PersistSystemUsers and UpdateLastModifiedBy are
                                        // both requested and ModifiedBy parses. For example,
                                        // UpdateType 26 (2+8+16) with SystemUserUpdateType 2 and
                                        // ModifiedBy "9" selects user 9.
                                        int modifiedBy = -1;
                                        var modifiedByUser = web.CurrentUser;

                                        if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers && (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                        {
                                            if (details.ModifiedBy != null)
                                            {
                                                TryParseAndFallback(details.ModifiedBy, out modifiedBy);
                                            }
                                            if (modifiedBy != -1)
                                            {
                                                modifiedByUser = web.AllUsers.GetByID(modifiedBy);
                                            }
                                        }

                                        switch (details.ApprovalStatusType)
                                        {
                                            // Pending, Draft and Scheduled: dates and editor are
                                            // saved first with UpdateOverwriteVersion, then status
                                            // and comment are set and saved with SystemUpdate, so
                                            // the status change does not restamp Modified or
                                            // Editor.
                                            case SPContentApprovalStatusType.Pending:
                                            case SPContentApprovalStatusType.Draft:
                                            case SPContentApprovalStatusType.Scheduled:
                                                {
                                                    #region pending / draft / scheduled block

                                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                                    {
                                                        // MinValue means no date was sent and is replaced by
                                                        // the server's current time.
                                                        item[Constants.XPlicaServiceCreated] = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                                                    }
                                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                                    {
                                                        item[Constants.XPlicaServiceModified] = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                                                    }

                                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                                    {
                                                        if (item.ParentList.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                                        {
                                                            item[Constants.XPlicaServiceDiscussionLastUpdated] = details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.DiscussionLastUpdated;
                                                        }
                                                    }

                                                    if (modifiedBy != -1)
                                                    {
                                                        item[Constants.XPlicaServiceModifiedBy] = modifiedByUser;
                                                    }

                                                    // The date save happens even when the list has no
                                                    // moderation information, in which case the status
                                                    // request is dropped.
                                                    item.UpdateOverwriteVersion();
                                                    if (item.ModerationInformation != null)
                                                    {
                                                        item.ModerationInformation.Comment = details.Comment;
                                                        item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                        item.SystemUpdate();
                                                    }

                                                    break;

                                                    #endregion
                                                }
                                            // Approved, Denied and unknown values take three
                                            // steps. First, an editor, if given, is saved. Next,
                                            // the status is changed through Update when it
                                            // differs, which stamps Modified and Editor. Finally,
                                            // the dates, discussion date and editor are written
                                            // again and saved with SystemUpdate.
                                            default:
                                                {
                                                    #region approved / denied / or unknown block

                                                    if (modifiedBy != -1)
                                                    {
                                                        item[Constants.XPlicaServiceModifiedBy] = modifiedByUser;
                                                        item.UpdateOverwriteVersion();
                                                        // errorString only collects markers here; it reaches
                                                        // the client only if a later step throws.
                                                        errorString += Constants.XPlicaModifyUserBecauseNotApproved;
                                                    }
                                                    if (item.ModerationInformation != null)
                                                    {
                                                        // Skipping an unchanged status avoids the extra
                                                        // Update and the extra stamp it would add.
                                                        if (item.ModerationInformation.Status != (SPModerationStatusType)details.ApprovalStatusType)
                                                        {
                                                            errorString += Constants.XPlicaSetSPContentApprovalStatusType;
                                                            item.ModerationInformation.Comment = details.Comment;
                                                            item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                            item.Update();
                                                            errorString += Constants.XPlicaContentApprovalUpdated;
                                                        }
                                                    }

                                                    errorString += Constants.XPlicaModifyLoopInCase;
                                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                                    {
                                                        item[Constants.XPlicaServiceCreated] = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                                                    }
                                                    errorString += Constants.XPlicaModifyLoopInCaseSecond;
                                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                                    {
                                                        item[Constants.XPlicaServiceModified] = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                                                    }
                                                    errorString += Constants.XPlicaModifyLoopInCaseThird;

                                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                                    {
                                                        if (item.ParentList.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                                        {
                                                            item[Constants.XPlicaServiceDiscussionLastUpdated] = details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.DiscussionLastUpdated;
                                                        }
                                                    }

                                                    errorString += Constants.XPlicaModifyUserInCase;
                                                    // The editor is rewritten for every status except
                                                    // Approved, so an approved item keeps whichever
                                                    // editor the earlier saves left.
                                                    if (modifiedBy != -1 && details.ApprovalStatusType != SPContentApprovalStatusType.Approved)
                                                    {
                                                        item[Constants.XPlicaServiceModifiedBy] = modifiedByUser;
                                                    }
                                                    errorString += Constants.XPlicaAfterIfPendingUpdate;

                                                    errorString += Constants.XPlicaBeforeSetComment;
                                                    if (item.ModerationInformation != null)
                                                    {
                                                        // Setting the comment is guarded separately: a
                                                        // failure appends its message to errorString, and
                                                        // the SystemUpdate still runs.
                                                        try
                                                        {
                                                            errorString += Constants.XPlicaAfterSetComment;
                                                            item.ModerationInformation.Comment = details.Comment;
                                                        }
                                                        catch (Exception exComment)
                                                        {
                                                            errorString = errorString + exComment.Message + Constants.XPlicaLineBreak;
                                                            if (item != null)
                                                            {
                                                                if (item.ModerationInformation.Comment == null)
                                                                {
                                                                    errorString += Constants.XPlicaNullComment;
                                                                }
                                                            }
                                                            else
                                                            {
                                                                errorString += Constants.XPlicaModerationObjNull;
                                                            }
                                                        }
                                                    }
                                                    errorString += Constants.XPlicaBeforeSysUpdateTwo;
                                                    // Final save of the reapplied dates and editor,
                                                    // without a new version or a new stamp.
                                                    item.SystemUpdate();
                                                    errorString += Constants.XPlicaAfterSysUpdateTwo;

                                                    break;

                                                    #endregion
                                                }
                                        }

                                        #endregion
                                    }
                                    else
                                    {
                                        // Approval without system dates: the editor is applied
                                        // only under PersistSystemUsers and UpdateLastModifiedBy,
                                        // and the save order mirrors the branches above.
                                        if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                                        {
                                            int modifiedBy = -1;
                                            var modifiedByUser = web.CurrentUser;
                                            if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers && (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy && details.IsFolder == false)
                                            {
                                                if (details.ModifiedBy != null)
                                                {
                                                    TryParseAndFallback(details.ModifiedBy, out modifiedBy);
                                                }
                                            }
                                            // A parsed editor id selects the save sequences below;
                                            // without one, status and comment are saved with a
                                            // plain Update, which stamps Modified and Editor.
                                            if (modifiedBy != -1)
                                            {
                                                modifiedByUser = web.AllUsers.GetByID(modifiedBy);
                                                switch (details.ApprovalStatusType)
                                                {
                                                    // Pending and Scheduled: the editor is saved first
                                                    // with UpdateOverwriteVersion, then status and
                                                    // comment with SystemUpdate.
                                                    case SPContentApprovalStatusType.Pending:
                                                    case SPContentApprovalStatusType.Scheduled:
                                                        {
                                                            #region pending / scheduled block

                                                            item[Constants.XPlicaServiceModifiedBy] = modifiedByUser;
                                                            item.UpdateOverwriteVersion();
                                                            if (item.ModerationInformation != null)
                                                            {
                                                                item.ModerationInformation.Comment = details.Comment;
                                                                item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                                item.SystemUpdate();
                                                            }
                                                            break;

                                                            #endregion
                                                        }
                                                    // Draft, Approved, Denied and unknown values: the
                                                    // status goes through Update when it differs, so the
                                                    // editor is assigned again afterwards and saved with
                                                    // SystemUpdate to replace the Editor stamp.
                                                    case SPContentApprovalStatusType.Draft:
                                                    default:
                                                        {
                                                            #region approved / denied / draft / invalid input block

                                                            item[Constants.XPlicaServiceModifiedBy] = modifiedByUser;
                                                            item.UpdateOverwriteVersion();
                                                            if (item.ModerationInformation != null)
                                                            {
                                                                if (item.ModerationInformation.Status != (SPModerationStatusType)details.ApprovalStatusType)
                                                                {
                                                                    item.ModerationInformation.Comment = details.Comment;
                                                                    item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                                    item.Update();
                                                                }
                                                            }
                                                            // Second assignment of the same editor, needed
                                                            // because the Update above stamps the calling user.
                                                            item[Constants.XPlicaServiceModifiedBy] = modifiedByUser;
                                                            if (item.ModerationInformation != null)
                                                            {
                                                                item.ModerationInformation.Comment = details.Comment;
                                                            }
                                                            item.SystemUpdate();
                                                            break;

                                                            #endregion
                                                        }
                                                }
                                            }
                                            else
                                            {
                                                if (item.ModerationInformation != null)
                                                {
                                                    item.ModerationInformation.Comment = details.Comment;
                                                    item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                    item.Update();
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // System dates without approval: the dates and, under
                                            // PersistSystemUsers, the editor are assigned and
                                            // stored with a single UpdateOverwriteVersion.
                                            if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates && details.IsFolder == false)
                                            {
                                                int modifiedBy = -1;
                                                var modifiedByUser = web.CurrentUser;
                                                if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers && (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy && details.IsFolder == false)
                                                {
                                                    if (details.ModifiedBy != null)
                                                    {
                                                        TryParseAndFallback(details.ModifiedBy, out modifiedBy);
                                                    }
                                                }
                                                if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                                {
                                                    item[Constants.XPlicaServiceCreated] = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                                                }
                                                if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                                {
                                                    item[Constants.XPlicaServiceModified] = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                                                }
                                                if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                                {
                                                    if (item.ParentList.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                                    {
                                                        item[Constants.XPlicaServiceDiscussionLastUpdated] = details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.DiscussionLastUpdated;
                                                    }
                                                }
                                                // The id is resolved only here, so GetByID failing
                                                // for an unknown id sends control to the general
                                                // catch.
                                                if (modifiedBy != -1)
                                                {
                                                    modifiedByUser = web.AllUsers.GetByID(modifiedBy);
                                                    item[Constants.XPlicaServiceModifiedBy] = modifiedByUser;
                                                }
                                                item.UpdateOverwriteVersion();
                                            }
                                            else
                                            {
                                                // Editor-only update: runs when neither approval nor
                                                // dates were requested but PersistSystemUsers and
                                                // UpdateLastModifiedBy were, and saves only when the
                                                // id parsed.
                                                if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers && (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy && details.IsFolder == false)
                                                {
                                                    int modifiedBy = -1;
                                                    var modifiedByUser = web.CurrentUser;

                                                    if (details.ModifiedBy != null)
                                                    {
                                                        TryParseAndFallback(details.ModifiedBy, out modifiedBy);
                                                    }

                                                    if (modifiedBy != -1)
                                                    {
                                                        modifiedByUser = web.AllUsers.GetByID(modifiedBy);
                                                        item[Constants.XPlicaServiceModifiedBy] = modifiedByUser;
                                                        item.UpdateOverwriteVersion();
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            catch (Exception exGeneral)
                            {
                                // Adds whether item had been resolved, which separates a lookup
                                // failure from a failure during the update.
                                if (item != null)
                                {
                                    errorString += Constants.XPlicaItemNotNull;
                                }
                                else
                                {
                                    errorString += Constants.XPlicaItemNull;
                                }
                                // The fault text is the explanation constant, then the exception
                                // message, then the marker trail.
                                throw new SoapException(Constants.XPlicaServiceUpdateMetadataExplan + exGeneral.Message + errorString, SoapException.ClientFaultCode);
                            }
                            finally
                            {
                                // Runs on success and on fault; minor versioning is re-enabled
                                // only when it was turned off above and the list had been
                                // resolved.
                                fileObject = null;
                                item = null;
                                if (isFilePublishNeeded)
                                {
                                    if (parentList != null)
                                    {
                                        parentList.EnableMinorVersions = true;
                                        parentList.Update();
                                    }
                                }
                            }

                            #endregion
                        }
                    }
                }
            } //XPlica Header

        }

        /// <summary>
        /// Writes field values from XML onto the item at itemUrl and saves it with SystemUpdate or
        /// Update. Each element named by Constants.XPlicaProperty gives the field's internal name
        /// in an attribute and the value as inner text. Values for DateTime fields are read as UTC
        /// and converted to the web's time zone, and all other values are assigned as text. A null
        /// updateXml makes the call do nothing.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public void UpdateListItem(string itemUrl, bool doesVersionSupressRequired, XmlElement updateXml)
        {
            SPWeb web = SPContext.Current.Web;

            if (updateXml != null)
            {
                SPListItem item = null;
                try
                {
                    // A failure to find the item, or in the final save, becomes a client fault
                    // with the list-item update prefix.
                    item = web.GetListItem(itemUrl);
                    if (item != null)
                    {
                        XmlNodeList nodes = updateXml.GetElementsByTagName(Constants.XPlicaProperty);
                        var webRegionalSettings = web.RegionalSettings;
                        var webTimeZone = webRegionalSettings.TimeZone;
                        var parentList = item.ParentList;
                        var fields = parentList.Fields;
                        if (nodes != null && fields != null)
                        {
                            foreach (XmlNode whichNode in nodes)
                            {
                                // Per-element guard: an element without the field-name attribute,
                                // or a value that cannot be stored even as text, is skipped
                                // silently, and the remaining elements are still applied.
                                try
                                {
                                    string fieldInternalName = whichNode.Attributes[Constants.XPlicaServiceFieldName].Value;
                                    string fieldValue = whichNode.InnerText;
                                    DateTime dateTimeConvertedValue = DateTime.MinValue;
                                    try
                                    {
                                        // GetFieldByInternalName throws for an unknown name; the
                                        // catch then assigns the text by that name anyway, and any
                                        // failure of that assignment falls to the silent
                                        // per-element catch.
                                        var parentSPField = fields.GetFieldByInternalName(fieldInternalName);
                                        if (parentSPField.Type == SPFieldType.DateTime)
                                        {
                                            try
                                            {
                                                dateTimeConvertedValue = DateTime.MinValue;
                                                // AssumeUniversal reads a value without an offset as
                                                // UTC, and AdjustToUniversal keeps the result in
                                                // UTC. So 10:00 and 10:00Z both become 10:00 UTC,
                                                // and then 11:00 for a web whose zone is one hour
                                                // ahead. The invariant culture means the text format
                                                // does not depend on the server's locale.
                                                if (DateTime.TryParse(fieldValue, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dateTimeConvertedValue))
                                                {
                                                    dateTimeConvertedValue = webTimeZone.UTCToLocalTime(dateTimeConvertedValue);
                                                    item[fieldInternalName] = dateTimeConvertedValue;
                                                }
                                                else
                                                {
                                                    // Date text that does not parse is handed to
                                                    // SharePoint as a string and left to the field's own
                                                    // conversion.
                                                    item[fieldInternalName] = fieldValue;
                                                }
                                            }
                                            catch (Exception)
                                            {
                                                item[fieldInternalName] = fieldValue;
                                            }
                                        }
                                        else
                                        {
                                            item[fieldInternalName] = fieldValue;
                                        }
                                    }
                                    catch (Exception)
                                    {
                                        item[fieldInternalName] = fieldValue;
                                    }
                                }
                                catch (Exception)
                                {

                                }
                            }

                            // SystemUpdate keeps Modified and Editor unchanged and adds no
                            // version; Update stamps them and follows the list's versioning
                            // settings.
                            if (doesVersionSupressRequired)
                            {
                                item.SystemUpdate();
                            }
                            else
                            {
                                item.Update();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(Constants.XPlicaServiceListItemUpdateExplain + ex.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    item = null;
                }
            }
        }

        /// <summary>
        /// Creates a new item in folderUrl of the list at listUrl when itemUrl is empty, or loads
        /// the existing item otherwise. It then applies field values from updateXml and system
        /// metadata from details, saves, and returns the item URL. When both updateXml and details
        /// are null, or no save is needed, the input itemUrl is returned unchanged.
        /// </summary>
        [WebMethod, SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public string AddOrUpdateListItem(string listUrl, string folderUrl, string itemUrl, bool doesVersionSupressRequired, XmlElement updateXml, SPMetadataUpdateDetails details)
        {
            SPWeb web = SPContext.Current.Web;
            SPListItem item = null;
            SPList list = null;
            SPRegionalSettings webRegionalSettings = null;
            SPTimeZone webTimeZone = null;

            if (updateXml != null || details != null)
            {
                try
                {
                    if (web != null)
                    {
                        #region Time zone correction block

                        // The time zone is read whenever a web exists, because the XML date
                        // parsing below needs it even when details is null.
                        webRegionalSettings = web.RegionalSettings;
                        webTimeZone = webRegionalSettings.TimeZone;

                        if (details != null)
                        {
                            // Only Created and Modified are converted here; this method does not
                            // handle the discussion date.
                            if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                            {
                                #region Created time zone correction

                                if (details.CreatedKind == SPSystemDateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                {
                                    try
                                    {
                                        details.Created = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : webTimeZone.UTCToLocalTime(details.Created);
                                    }
                                    catch (Exception)
                                    {
                                        details.Created = DateTime.Now;
                                    }
                                }

                                #endregion

                                #region Last modified time zone correction

                                if (details.ModifiedKind == SPSystemDateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                {
                                    try
                                    {
                                        details.Modified = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : webTimeZone.UTCToLocalTime(details.Modified);
                                    }
                                    catch (Exception)
                                    {
                                        details.Modified = DateTime.Now;
                                    }
                                }

                                #endregion
                            }
                        }

                        #endregion

                        try
                        {
                            // An empty itemUrl means create: AddItem returns an unsaved item in
                            // the folder, which is stored only by the Update or SystemUpdate at
                            // the end.
                            if (string.IsNullOrEmpty(itemUrl))
                            {
                                list = web.GetList(listUrl);
                                if (list != null)
                                {
                                    item = list.AddItem(folderUrl, SPFileSystemObjectType.File);
                                }
                                else
                                {
                                    // This exception is wrapped by the inner catch and then again
                                    // by the outer one, so the client sees both prefixes before
                                    // the message.
                                    throw new System.ApplicationException(Constants.XPlicaServiceNoParentList);
                                }
                            }
                            else
                            {
                                // For an existing item the list comes from the item itself, so
                                // listUrl and folderUrl are not used.
                                item = web.GetListItem(itemUrl);
                                list = item.ParentList;
                            }

                            if (item != null)
                            {
                                SPUser createdby = web.CurrentUser, modifiedby = web.CurrentUser;
                                DateTime created = DateTime.Now, modified = DateTime.Now;
                                int createdbyid = -1, modifiedbyid = -1;
                                // Set by every XML assignment and every details step; when details
                                // asks for a real update type, it alone decides whether the final
                                // Update runs.
                                bool updateNeeded = false;
                                #region ListItem with folders

                                // Same XML rules as UpdateListItem, except that each assignment
                                // also marks the item for saving.
                                if (updateXml != null)
                                {
                                    XmlNodeList nodes = updateXml.GetElementsByTagName(Constants.XPlicaProperty);
                                    var fields = list.Fields;
                                    if (nodes != null && fields != null)
                                    {
                                        foreach (XmlNode whichNode in nodes)
                                        {
                                            try
                                            {
                                                string fieldInternalName = whichNode.Attributes[Constants.XPlicaServiceFieldName].Value;
                                                string fieldValue = whichNode.InnerText;
                                                DateTime dateTimeConvertedValue = DateTime.MinValue;
                                                try
                                                {
                                                    var parentSPField = fields.GetFieldByInternalName(fieldInternalName);
                                                    if (parentSPField.Type == SPFieldType.DateTime)
                                                    {
                                                        try
                                                        {
                                                            dateTimeConvertedValue = DateTime.MinValue;
                                                            if (DateTime.TryParse(fieldValue, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dateTimeConvertedValue))
                                                            {
                                                                dateTimeConvertedValue = webTimeZone.UTCToLocalTime(dateTimeConvertedValue);
                                                                item[fieldInternalName] = dateTimeConvertedValue;
                                                                updateNeeded = true;
                                                            }
                                                            else
                                                            {
                                                                updateNeeded = true;
                                                                item[fieldInternalName] = fieldValue;
                                                            }
                                                        }
                                                        catch (Exception)
                                                        {
                                                            updateNeeded = true;
                                                            item[fieldInternalName] = fieldValue;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        updateNeeded = true;
                                                        item[fieldInternalName] = fieldValue;
                                                    }
                                                }
                                                catch (Exception)
                                                {
                                                    updateNeeded = true;
                                                    item[fieldInternalName] = fieldValue;
                                                }
                                            }
                                            catch (Exception)
                                            {

                                            }
                                        }
                                    }
                                }
                                #endregion

                                #region Foldern File Update/Creat with systemDates,SytemUsers,V-supression

                                if (details != null)
                                {
                                    // Without version suppression, an approval change on an
                                    // existing item first saves the XML changes with Update and
                                    // reloads the item. The approval and system fields below are
                                    // then applied to a fresh copy, while updateNeeded keeps
                                    // whatever value the XML step gave it.
                                    if (!details.SuppressVersion && !string.IsNullOrEmpty(itemUrl) && (details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                                    {
                                        item.Update();
                                        item = web.GetListItem(itemUrl);
                                    }

                                    // Version suppression for an existing item: when unsafe
                                    // updates are allowed and the list has no content approval,
                                    // the content status field is written as 3 and saved with
                                    // SystemUpdate, then set to 0 in memory for the final save.
                                    if (details.SuppressVersion && !string.IsNullOrEmpty(itemUrl))
                                    {
                                        try
                                        {
                                            if (details.AllowUnsafeUpdates && item.ModerationInformation == null && list.EnableModeration == false)
                                            {
                                                item[Constants.XPlicaServiceContentStatus] = 3;
                                                item.SystemUpdate();
                                                item[Constants.XPlicaServiceContentStatus] = 0;
                                                updateNeeded = true;
                                            }
                                        }
                                        catch (Exception exAllowUnsafe)
                                        {
                                            item = null;

                                            if (details.AllowUnsafeUpdates)
                                            {
                                                throw new SoapException(Constants.XPlicaServiceContentStatusExplan + exAllowUnsafe.Message, SoapException.ClientFaultCode);
                                            }
                                            else
                                            {
                                                throw new SoapException(Constants.XPlicaServiceContentStatus + exAllowUnsafe.Message, SoapException.ClientFaultCode);
                                            }
                                        }
                                    }

                                    // Dates follow the same MinValue rule as elsewhere: when no
                                    // value was sent, the server's current time is used.
                                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                                    {
                                        #region update system dates
                                        try
                                        {
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                            {
                                                created = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                                                item[Constants.XPlicaServiceCreated] = created;
                                                updateNeeded = true;
                                            }
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                            {
                                                modified = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                                                item[Constants.XPlicaServiceModified] = modified;
                                                updateNeeded = true;
                                            }
                                        }
                                        catch (Exception exDate)
                                        {
                                            throw new SoapException(Constants.XPlicaServiceSysDateExplan + exDate.Message, SoapException.ClientFaultCode);
                                        }
                                        #endregion
                                    }

                                    // User resolution mirrors the folder path of
                                    // UpdateSystemMetadata: a failed parse or lookup falls back to
                                    // the calling user, and each field is written in every case
                                    // once its flag is set.
                                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                                    {
                                        #region update system users

                                        try
                                        {
                                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                            {
                                                try
                                                {
                                                    #region created by id assignment block

                                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                                    {
                                                        if (details.CreatedBy != null)
                                                        {
                                                            TryParseAndFallback(details.CreatedBy, out createdbyid);
                                                        }

                                                        if (createdbyid != -1)
                                                        {
                                                            createdby = web.AllUsers.GetByID(createdbyid);
                                                        }
                                                        else
                                                        {
                                                            createdby = web.CurrentUser;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        createdby = web.CurrentUser;
                                                    }

                                                    #endregion
                                                }
                                                catch (Exception)
                                                {
                                                    createdby = web.CurrentUser;
                                                }
                                                finally
                                                {
                                                    item[Constants.XPlicaServiceCreatedBy] = createdby;
                                                    updateNeeded = true;
                                                }
                                            }

                                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                            {
                                                try
                                                {
                                                    #region modified by id assignment block

                                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                                    {
                                                        if (details.ModifiedBy != null)
                                                        {
                                                            TryParseAndFallback(details.ModifiedBy, out modifiedbyid);
                                                        }

                                                        if (modifiedbyid != -1)
                                                        {
                                                            modifiedby = web.AllUsers.GetByID(modifiedbyid);
                                                        }
                                                        else
                                                        {
                                                            modifiedby = web.CurrentUser;
                                                        }
                                                    }
                                                    else
                                                    {
                                                        modifiedby = web.CurrentUser;
                                                    }

                                                    #endregion
                                                }
                                                catch (Exception)
                                                {
                                                    modifiedby = web.CurrentUser;
                                                }
                                                finally
                                                {
                                                    item[Constants.XPlicaServiceModifiedBy] = modifiedby;
                                                    updateNeeded = true;
                                                }
                                            }
                                        }
                                        catch (Exception exUser)
                                        {
                                            throw new SoapException(Constants.XPlicaServiceSysUserExplan + exUser.Message, SoapException.ClientFaultCode);
                                        }
                                        #endregion
                                    }

                                    // Status and comment are applied only when the item carries
                                    // moderation information, which happens when the list uses
                                    // content approval.
                                    if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                                    {
                                        #region Update approvals

                                        if (item.ModerationInformation != null)
                                        {
                                            item.ModerationInformation.Comment = details.Comment;
                                            item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                            updateNeeded = true;
                                        }

                                        #endregion
                                    }
                                    else // If the approval status update is not required via APIs, the comments will be update as it is 
                                    {
                                        // With content approval on and versions suppressed, the
                                        // item's current comment and status are assigned back
                                        // unchanged and a save is requested; any failure here is
                                        // ignored.
                                        if (list.EnableModeration && details.SuppressVersion)
                                        {
                                            try
                                            {
                                                if (item.ModerationInformation != null)
                                                {
                                                    string tempComment = item.ModerationInformation.Comment;
                                                    SPModerationStatusType tempModerationStatus = item.ModerationInformation.Status;
                                                    item.ModerationInformation.Comment = tempComment;
                                                    item.ModerationInformation.Status = tempModerationStatus;
                                                    updateNeeded = true;
                                                }
                                            }
                                            catch (Exception)
                                            {
                                            }
                                        }
                                    }
                                }

                                // No details, or exactly UpdateNone, means the XML changes are
                                // saved as the doesVersionSupressRequired flag says and item.Url
                                // is returned. A combination such as UpdateNone|UpdateSystemDates
                                // (3) takes the else branch.
                                if (details == null || details.UpdateType == SPMetadataUpdateType.UpdateNone)
                                {
                                    if (doesVersionSupressRequired)
                                    {
                                        item.SystemUpdate();
                                    }
                                    else
                                    {
                                        item.Update();
                                    }
                                    itemUrl = item.Url;
                                }
                                else
                                {
                                    // With a real update type, the item is saved with Update only
                                    // when something was assigned; doesVersionSupressRequired is
                                    // not consulted on this path.
                                    if (updateNeeded)
                                    {
                                        item.Update();

                                        // item.Url replaces the input, so for a newly created item
                                        // the caller learns its URL.
                                        itemUrl = item.Url;
                                    }
                                }
                                #endregion
                            }
                            else
                            {
                                throw new System.ApplicationException(Constants.XPlicaServiceItemNotExists);
                            }
                        }
                        catch (Exception ex)
                        {
                            // Wraps every failure from lookup through save with the
                            // create-with-metadata prefix.
                            throw new SoapException(Constants.XPlicaServiceCreateWithMetadataExplan + ex.Message, SoapException.ClientFaultCode);
                        }
                        finally
                        {
                            list = null;
                            item = null;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Second wrapping: faults from the inner block, including SoapExceptions, gain
                    // the top-level prefix as well.
                    throw new SoapException(Constants.XPlicaServiceTopExplan + ex.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    item = null;
                }
            }

            return itemUrl;
        } //AddOr UpdateListItem

        /// <summary>
        /// Same XML field update as UpdateListItem, but the item is found by its integer ID in the
        /// list at url.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public void UpdateListItemByID(string url, int ID, bool doesVersionSupressRequired, XmlElement updateXml)
        {
            SPWeb web = SPContext.Current.Web;

            if (updateXml != null)
            {
                SPList list = null;
                SPListItem item = null;
                var webRegionalSettings = web.RegionalSettings;
                var webTimeZone = webRegionalSettings.TimeZone;
                try
                {
                    list = web.GetList(url);
                    // GetItemById throws for an ID that is not in the list, which becomes the
                    // list-item update fault.
                    item = list.GetItemById(ID);
                    if (item != null)
                    {
                        XmlNodeList nodes = updateXml.GetElementsByTagName(Constants.XPlicaProperty);
                        var fields = list.Fields;
                        if (nodes != null && fields != null)
                        {
                            foreach (XmlNode whichNode in nodes)
                            {
                                try
                                {
                                    string fieldInternalName = whichNode.Attributes[Constants.XPlicaServiceFieldName].Value;
                                    string fieldValue = whichNode.InnerText;
                                    DateTime dateTimeConvertedValue = DateTime.MinValue;
                                    try
                                    {
                                        var parentSPField = fields.GetFieldByInternalName(fieldInternalName);
                                        if (parentSPField.Type == SPFieldType.DateTime)
                                        {
                                            try
                                            {
                                                dateTimeConvertedValue = DateTime.MinValue;
                                                if (DateTime.TryParse(fieldValue, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dateTimeConvertedValue))
                                                {
                                                    dateTimeConvertedValue = webTimeZone.UTCToLocalTime(dateTimeConvertedValue);
                                                    item[fieldInternalName] = dateTimeConvertedValue;
                                                }
                                                else
                                                {
                                                    item[fieldInternalName] = fieldValue;
                                                }
                                            }
                                            catch (Exception)
                                            {
                                                item[fieldInternalName] = fieldValue;
                                            }
                                        }
                                        else
                                        {
                                            item[fieldInternalName] = fieldValue;
                                        }
                                    }
                                    catch (Exception)
                                    {
                                        item[fieldInternalName] = fieldValue;
                                    }
                                }
                                catch (Exception)
                                {

                                }
                            }
                            // The flag picks between SystemUpdate, which keeps Modified and
                            // Editor, and Update, which stamps them.
                            if (doesVersionSupressRequired)
                            {
                                item.SystemUpdate();
                            }
                            else
                            {
                                item.Update();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(Constants.XPlicaServiceListItemUpdateExplain + ex.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    item = null;
                }
            }
        }

        /// <summary>
        /// Adds an item with a caller-chosen ID and title to the list at listUrl, in folderURL. The
        /// built-in ID field is made writable and the list saved before the item is created, so the
        /// ID can be assigned on the new item; afterwards the field is made read-only again.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public void AddItem(string listUrl, string folderURL, int id, string title)
        {
            SPWeb web = SPContext.Current.Web;
            SPList list = null;
            if (web != null)
            {
                try
                {
                    list = web.GetList(listUrl);
                    var itemType = SPFileSystemObjectType.File;
                    // Clearing ReadOnlyField and saving the list lets the ID be assigned on the
                    // unsaved item below.
                    list.Fields[SPBuiltInFieldId.ID].ReadOnlyField = false;
                    list.Update();
                    SPListItem newItem = list.Items.Add(folderURL, itemType);
                    newItem[SPBuiltInFieldId.ID] = id;
                    newItem[Constants.XPlicaTitleAttribute] = title;
                    newItem.Update();
                    // The ID field is made read-only again, and the list saved, once the item
                    // exists.
                    list.Fields[SPBuiltInFieldId.ID].ReadOnlyField = true;
                    list.Update();
                }
                catch (Exception ex)
                {
                    // The fault carries only the raw exception message, with no prefix.
                    throw new SoapException(ex.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    list = null;
                }
            }
        }

        /// <summary>
        /// Adds a file attachment to the item at itemUrl and saves with SystemUpdate, so Modified,
        /// Editor and the version stay as they were.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public void AddAttachment(string itemUrl, string fileName, byte[] content)
        {
            SPWeb web = SPContext.Current.Web;
            SPListItem item = null;
            SPAttachmentCollection attachements = null;

            if (web != null)
            {
                try
                {
                    item = web.GetListItem(itemUrl);
                    if (item != null)
                    {
                        attachements = item.Attachments;
                        if (attachements != null)
                        {
                            attachements.Add(fileName, content);
                            item.SystemUpdate();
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
        /// Deletes the named attachment from the item at itemUrl, saving with SystemUpdate as
        /// AddAttachment does.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public void RemoveAttachment(string itemUrl, string fileName)
        {
            SPWeb web = SPContext.Current.Web;
            SPListItem item = null;
            SPAttachmentCollection attachements = null;


            if (web != null)
            {
                try
                {
                    item = web.GetListItem(itemUrl);
                    if (item != null)
                    {
                        attachements = item.Attachments;
                        if (attachements != null)
                        {
                            attachements.Delete(fileName);
                            item.SystemUpdate();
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
        /// Updates system metadata of any list item found by itemUrl. It uses the same header
        /// check, UTC conversion and user resolution as UpdateSystemMetadata, plus the
        /// content-status step of AddOrUpdateListItem. At the end a single save method is chosen
        /// from SuppressVersion and UpdateType.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public void UpdateListItemSystemMetadata(string itemUrl, SPMetadataUpdateDetails details)
        {
            SPWeb web = SPContext.Current.Web;
            SPList list = null;
            SPListItem item = null;
            SPRegionalSettings webRegionalSettings = null;
            SPTimeZone webTimeZone = null;

            // Same gate as UpdateSystemMetadata: the token byte must lie between 1 and 31 and
            // equal UpdateType, and a null web skips the body.
            if (OMReadAndVerifyUpdaterHeader((int)details.UpdateType, (int)SPMetadataUpdateType.UpdateNone, (int)(SPMetadataUpdateType.UpdateNone |
                                                                                         SPMetadataUpdateType.UpdateSystemDates |
                                                                                         SPMetadataUpdateType.UpdateSystemUsers |
                                                                                         SPMetadataUpdateType.PersistSystemUsers |
                                                                                         SPMetadataUpdateType.UpdateApprovalStatus)) && web != null)
            {
                #region Time zone correction block

                // Converts Created, Modified and discussion dates marked Utc to the web's time
                // zone in place; MinValue or a failed conversion becomes the current time.
                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                {
                    webRegionalSettings = web.RegionalSettings;
                    webTimeZone = webRegionalSettings.TimeZone;

                    #region Created time zone correction

                    if (details.CreatedKind == SPSystemDateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                    {
                        try
                        {
                            details.Created = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : webTimeZone.UTCToLocalTime(details.Created);
                        }
                        catch (Exception)
                        {
                            details.Created = DateTime.Now;
                        }
                    }

                    #endregion

                    #region Last modified time zone correction

                    if (details.ModifiedKind == SPSystemDateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                    {
                        try
                        {
                            details.Modified = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : webTimeZone.UTCToLocalTime(details.Modified);
                        }
                        catch (Exception)
                        {
                            details.Modified = DateTime.Now;
                        }
                    }

                    #endregion

                    #region Discussion last updated time zone correction

                    if (details.DiscussionLastUpdatedKind == SPSystemDateTimeKind.Utc && (details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                    {
                        try
                        {
                            details.DiscussionLastUpdated = details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : webTimeZone.UTCToLocalTime(details.DiscussionLastUpdated);
                        }
                        catch (Exception)
                        {
                            details.DiscussionLastUpdated = DateTime.Now;
                        }
                    }

                    #endregion
                }
                #endregion

                try
                {
                    item = web.GetListItem(itemUrl);
                    list = item.ParentList;
                    if (item != null)
                    {
                        SPUser createdby = web.CurrentUser, modifiedby = web.CurrentUser;
                        DateTime created = DateTime.Now, modified = DateTime.Now, discussionUpdated = DateTime.Now;
                        int createdbyid = -1, modifiedbyid = -1;
                        bool updateNeeded = false;


                        // Same content-status step as AddOrUpdateListItem: written as 3 and saved,
                        // then reset to 0 in memory for the final save, and only with unsafe
                        // updates allowed on a list without content approval.
                        if (details.SuppressVersion)
                        {
                            try
                            {
                                if (details.AllowUnsafeUpdates && item.ModerationInformation == null && list.EnableModeration == false)
                                {
                                    item[Constants.XPlicaServiceContentStatus] = 3;
                                    item.SystemUpdate();
                                    item[Constants.XPlicaServiceContentStatus] = 0;
                                    updateNeeded = true;
                                }
                            }
                            catch (Exception exAllowUnsafe)
                            {
                                item = null;
                                // Raised as an ApplicationException so the outer catch reports it
                                // with the create-with-metadata prefix.
                                throw new System.ApplicationException(Constants.XPlicaServiceContentStatus + exAllowUnsafe.Message);
                            }
                        }
                        if (item != null)
                        {
                            if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                            {
                                #region Update system dates

                                try
                                {
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                    {
                                        created = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                                        item[Constants.XPlicaServiceCreated] = created;
                                        updateNeeded = true;
                                    }
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                    {
                                        modified = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                                        item[Constants.XPlicaServiceModified] = modified;
                                        updateNeeded = true;
                                    }
                                    if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                    {
                                        discussionUpdated = details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.DiscussionLastUpdated;
                                        // Uses the list read from the item, and stores the date
                                        // only on discussion boards.
                                        if (list.BaseTemplate == SPListTemplateType.DiscussionBoard)
                                        {
                                            item[Constants.XPlicaServiceDiscussionLastUpdated] = discussionUpdated;
                                            updateNeeded = true;
                                        }
                                    }
                                }
                                catch (Exception exDate)
                                {
                                    throw new SoapException(Constants.XPlicaServiceSysDateExplan + exDate.Message, SoapException.ClientFaultCode);
                                }
                                #endregion
                            }

                            // Resolves Created By and Modified By as the other methods do; each
                            // requested field is written even when its id could not be used.
                            if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
                            {
                                #region Update system users

                                try
                                {
                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                    {
                                        try
                                        {
                                            #region created by id assignment block

                                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                                            {
                                                if (details.CreatedBy != null)
                                                {
                                                    TryParseAndFallback(details.CreatedBy, out createdbyid);
                                                }

                                                if (createdbyid != -1)
                                                {
                                                    createdby = web.AllUsers.GetByID(createdbyid);
                                                }
                                                else
                                                {
                                                    createdby = web.CurrentUser;
                                                }
                                            }
                                            else
                                            {
                                                createdby = web.CurrentUser;
                                            }

                                            #endregion
                                        }
                                        catch (Exception)
                                        {
                                            createdby = web.CurrentUser;
                                        }
                                        finally
                                        {
                                            item[Constants.XPlicaServiceCreatedBy] = createdby;
                                            updateNeeded = true;
                                        }
                                    }

                                    if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                    {
                                        try
                                        {
                                            #region modified by id assignment block

                                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                            {
                                                if (details.ModifiedBy != null)
                                                {
                                                    TryParseAndFallback(details.ModifiedBy, out modifiedbyid);
                                                }

                                                if (modifiedbyid != -1)
                                                {
                                                    modifiedby = web.AllUsers.GetByID(modifiedbyid);
                                                }
                                                else
                                                {
                                                    modifiedby = web.CurrentUser;
                                                }
                                            }
                                            else
                                            {
                                                modifiedby = web.CurrentUser;
                                            }

                                            #endregion
                                        }
                                        catch (Exception)
                                        {
                                            modifiedby = web.CurrentUser;
                                        }
                                        finally
                                        {
                                            item[Constants.XPlicaServiceModifiedBy] = modifiedby;
                                            updateNeeded = true;
                                        }
                                    }
                                }
                                catch (Exception exUser)
                                {
                                    throw new SoapException(Constants.XPlicaServiceSysUserExplan + exUser.Message, SoapException.ClientFaultCode);
                                }

                                #endregion
                            }

                            // Status and comment are set only on items with moderation
                            // information; the actual save happens at the end.
                            if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                            {
                                if (item.ModerationInformation != null)
                                {
                                    item.ModerationInformation.Comment = details.Comment;
                                    item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                    updateNeeded = true;
                                }
                            }
                            else // If the approval status update is not required via APIs, the comments will be update as it is 
                            {
                                // Reassigns the current comment and status unchanged to request a
                                // save under content approval with versions suppressed; failures
                                // are ignored.
                                if (list.EnableModeration && details.SuppressVersion)
                                {
                                    try
                                    {
                                        if (item.ModerationInformation != null)
                                        {
                                            string tempComment = item.ModerationInformation.Comment;
                                            SPModerationStatusType tempModerationStatus = item.ModerationInformation.Status;
                                            item.ModerationInformation.Comment = tempComment;
                                            item.ModerationInformation.Status = tempModerationStatus;
                                            updateNeeded = true;
                                        }
                                    }
                                    catch (Exception)
                                    {
                                    }
                                }
                            }

                            // Save choice: SuppressVersion off gives Update; SuppressVersion on
                            // with exactly UpdateNone gives SystemUpdate; any other UpdateType
                            // gives UpdateOverwriteVersion. For example, UpdateType 2 with
                            // SuppressVersion true overwrites the current version with the new
                            // dates.
                            if (updateNeeded)
                            {
                                if (details.SuppressVersion == false)
                                {
                                    item.Update();
                                }
                                else
                                {
                                    if (details.UpdateType == SPMetadataUpdateType.UpdateNone)
                                    {
                                        item.SystemUpdate();
                                    }
                                    else
                                    {
                                        item.UpdateOverwriteVersion();
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(Constants.XPlicaServiceCreateWithMetadataExplan + ex.Message, SoapException.ClientFaultCode);
                }
                finally
                {
                    item = null;
                    list = null;
                }
            }
        }

        /// <summary>
        /// Searches the user profile service for groups matching accountName and returns the
        /// SourceReference of the first group whose display name equals accountName, ignoring case.
        /// An empty string means no match, and the fetcher header must pass first.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public string GetADsPath(string accountName)
        {
            string adspath = string.Empty;
            if (OMReadAndVerifyFetcherHeader())
            {
                #region process

                ProfileSearchManager profSearchManager = null;
                ProfileBase[] profiles = null;

                try
                {
                    // The profile search manager comes from the current service context.
                    profSearchManager = ProfileSearchManager.GetProfileSearchManager(SPServiceContext.Current);
                    if (profSearchManager != null)
                    {
                        // The search uses the trimmed account name and asks for groups only, while
                        // the match below compares against the name as passed.
                        profiles = profSearchManager.Search(new[] { accountName.Trim() }, ProfileSearchFlags.Groups);
                        if (profiles != null)
                        {
                            MemberGroup memberGroup;
                            foreach (ProfileBase profile in profiles)
                            {
                                memberGroup = (MemberGroup)profile;
                                // A group whose display name cannot be read is skipped silently.
                                try
                                {
                                    if (string.Equals(accountName, memberGroup.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        adspath = memberGroup.SourceReference;
                                        // Stops at the first group whose display name matches.
                                        break;
                                    }
                                }
                                catch
                                {
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(Constants.XPlicaServiceADsPath + ex.Message, SoapException.ClientFaultCode);
                }

                #endregion
            }

            return adspath;
        }

        /// <summary>
        /// Lists every audience known to the audience manager as a name and an ID string, once the
        /// fetcher header passes.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public List<SPGlobalAudience> GetGlobalAudiences()
        {
            List<SPGlobalAudience> audiences = new List<SPGlobalAudience>();
            if (OMReadAndVerifyFetcherHeader())
            {
                try
                {
                    AudienceManager am = new AudienceManager();
                    AudienceCollection allAudiences = am.Audiences;
                    foreach (Audience singleAudience in allAudiences)
                    {
                        try
                        {
                            audiences.Add(new SPGlobalAudience(singleAudience.AudienceName, singleAudience.AudienceID.ToString()));
                        }
                        catch (Exception)
                        {
                            // An audience that cannot be read is left out without any message.
                            ;
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new SoapException(Constants.XPlicaServiceAudience + ex.Message, SoapException.ClientFaultCode);
                }
            }

            return audiences;
        }

        /// <summary>
        /// Checks in a checked-out file at itemUrl with SPCheckinType.OverwriteCheckIn, which
        /// replaces the current version instead of adding one. It returns true on success and false
        /// only when there is no context web; every other failure raises a fault.
        /// </summary>
        [System.Web.Services.WebMethod]
        public bool OverwriteCheckIn(string itemUrl, string comments)
        {
            bool isCheckedInOvewritten = false;
            SPWeb web = SPContext.Current.Web;
            SPFile file = null;
            try
            {
                if (web != null)
                {
                    file = web.GetFile(itemUrl);
                    if (file != null)
                    {
                        // A file that is not checked out cannot be checked in this way, so it is
                        // reported as a fault instead of being skipped.
                        if (file.CheckOutType != SPFile.SPCheckOutType.None)
                        {
                            file.CheckIn(comments, SPCheckinType.OverwriteCheckIn);
                            isCheckedInOvewritten = true;
                        }
                        else
                        {
                            throw new SoapException(Constants.XPlicaServiceCheckOutNone, SoapException.ClientFaultCode);
                        }
                    }
                    else
                    {
                        throw new SoapException(Constants.XPlicaServiceTargetFileNotExists, SoapException.ClientFaultCode);
                    }
                }
            }
            catch (Exception ex)
            {
                // Every failure, including the two faults raised above, is rethrown as a new
                // client fault that keeps only the message.
                throw new SoapException(ex.Message, SoapException.ClientFaultCode);
            }
            finally
            {
                web = null;
                file = null;
            }

            return isCheckedInOvewritten;
        }

        #region Service Library Support Methods

        /// <summary>
        /// Encodes a single identifier value, passed as a one-element identifier array, into the
        /// encoded entity-instance id format used by Business Data Connectivity.
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public string GetEncodedPropertyID(string propertyID)
        {
            return EntityInstanceIdEncoder.EncodeEntityInstanceId(new object[] { propertyID });
        }

        /// <summary>
        /// Returns the names of the default finder filters of the external content type behind a
        /// business data field. The field is found by list GUID and internal name on the site at
        /// url, and its system instance name and entity name lead through the BDC metadata catalog
        /// to the entity. Any error recorded along the way becomes a fault at the end, and filters
        /// collected so far are discarded.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public List<string> GetBdcFilters(string url, Guid listGuid, string fieldName)
        {
            List<string> allViews = new List<string>();
            string errorString = string.Empty;
            // A new SPSite is opened from url and disposed by the using block, together with the
            // web opened from it.
            using (var site = new SPSite(url))
            {
                try
                {
                    using (var web = site.OpenWeb())
                    {
                        try
                        {
                            BdcService service = new BdcService();
                            SPServiceContext context = SPServiceContext.GetContext(site);
                            DatabaseBackedMetadataCatalog dbCatalog = null;

                            dbCatalog = service.GetDatabaseBackedMetadataCatalog(context);
                            SPList list = web.Lists[listGuid];
                            SPField field = list.Fields.GetFieldByInternalName(fieldName);
                            // The cast throws if the field is not a business data field, and that
                            // failure lands in the BDC catch.
                            SPBusinessDataField bf = (SPBusinessDataField)field;
                            INamedLobSystemDictionary systemDictionary = null;
                            ILobSystem lobSystem = null;
                            ILobSystemInstance lobSystemInstance = null;
                            IEntity entity = null;

                            try
                            {
                                // Systems are listed through GetLobSystems with the pattern
                                // constant and then looked up by the field's system instance name.
                                systemDictionary = dbCatalog.GetLobSystems(Constants.XPlicaServiceBRACKS);
                                if (systemDictionary != null && systemDictionary.Count > 0 && systemDictionary.ContainsKey(bf.SystemInstanceName))
                                {
                                    lobSystem = systemDictionary[bf.SystemInstanceName];
                                    // The same system instance name serves as the key for both the
                                    // system and its instance.
                                    lobSystemInstance = lobSystem.GetLobSystemInstances()[bf.SystemInstanceName];
                                    if (lobSystemInstance != null)
                                    {
                                        var collectionEntities = lobSystemInstance.GetEntities();
                                        // The loop does not stop at the first match, so when
                                        // several namespaces hold an entity of that name, the last
                                        // one enumerated is used.
                                        foreach (var entityNamespace in collectionEntities.Values)
                                        {
                                            if (entityNamespace != null && entityNamespace.ContainsKey(bf.EntityName))
                                            {
                                                entity = entityNamespace[bf.EntityName];
                                            }
                                        }
                                    }
                                }
                            }
                            catch (Exception exEntityStep)
                            {
                                // Recorded and raised as a fault at the end, unless a later catch
                                // replaces it.
                                errorString = exEntityStep.Message;
                            }

                            if (entity != null)
                            {
                                // An entity without default finder filters yields an empty list
                                // and no error.
                                IFilterCollection coll = entity.GetDefaultFinderFilters();
                                if (coll != null && coll.Count > 0)
                                {
                                    foreach (var filter in coll)
                                    {
                                        // Each filter is cast to FilterBase to read its name.
                                        var filterBase = (FilterBase)filter;
                                        allViews.Add(filterBase.Name);
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            errorString = Constants.XPlicaBDCExplain + ex.Message + Constants.XPlicaServiceErrorSeperator;
                        }
                    }
                }
                catch (Exception ex)
                {
                    errorString = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
                }
            }

            // Only the last recorded error is reported, since each catch assigns rather than
            // appends.
            if (!string.IsNullOrEmpty(errorString))
            {
                throw new SoapException(errorString, SoapException.ClientFaultCode);
            }

            return allViews;
        }

        /// <summary>
        /// Looks up one external record by its encoded identifier. It returns the identifier
        /// field's name, that field's raw and encoded value, and the formatted value of every field
        /// in the entity's specific finder view. The entity is located as in GetBdcFilters, and the
        /// record must be found and must re-encode to the input before any field values are read.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public LobSystemDetails GetLobRecordByID(string url, Guid listGuid, string fieldName, string encodedIdentifier)
        {
            LobSystemDetails lobSystemDetail = null;
            string errorString = string.Empty;
            try
            {
                using (var site = new SPSite(url))
                {
                    try
                    {
                        using (var web = site.OpenWeb())
                        {
                            try
                            {
                                BdcService service = new BdcService();
                                SPServiceContext context = SPServiceContext.GetContext(site);
                                DatabaseBackedMetadataCatalog dbCatalog = null;

                                dbCatalog = service.GetDatabaseBackedMetadataCatalog(context);
                                SPList list = web.Lists[listGuid];
                                SPField field = list.Fields.GetFieldByInternalName(fieldName);
                                SPBusinessDataField bf = (SPBusinessDataField)field;
                                INamedLobSystemDictionary systemDictionary = null;
                                ILobSystem lobSystem = null;
                                ILobSystemInstance lobSystemInstance = null;
                                IEntity entity = null;

                                try
                                {
                                    systemDictionary = dbCatalog.GetLobSystems(Constants.XPlicaServiceBRACKS);
                                    if (systemDictionary != null && systemDictionary.Count > 0 && systemDictionary.ContainsKey(bf.SystemInstanceName))
                                    {
                                        lobSystem = systemDictionary[bf.SystemInstanceName];
                                        lobSystemInstance = lobSystem.GetLobSystemInstances()[bf.SystemInstanceName];
                                        if (lobSystemInstance != null)
                                        {
                                            var collectionEntities = lobSystemInstance.GetEntities();
                                            foreach (var entityNamespace in collectionEntities.Values)
                                            {
                                                if (entityNamespace != null && entityNamespace.ContainsKey(bf.EntityName))
                                                {
                                                    entity = entityNamespace[bf.EntityName];
                                                }
                                            }
                                        }
                                    }
                                }
                                catch (Exception exEntityStep)
                                {
                                    errorString = exEntityStep.Message;
                                }

                                if (entity != null)
                                {
                                    IEntityInstance old = null;
                                    Identity router = null;
                                    try
                                    {
                                        // DecodeEntityInstanceId turns the encoded text back into
                                        // identifier values, which are wrapped in an Identity for
                                        // FindSpecific.
                                        var lobIdentifiers = EntityInstanceIdEncoder.DecodeEntityInstanceId(encodedIdentifier);
                                        router = new Identity(lobIdentifiers);
                                        old = entity.FindSpecific(router, lobSystemInstance);
                                    }
                                    catch (Exception exDecodeEntityStep)
                                    {
                                        // A decode or lookup failure leaves old null, so the else
                                        // branch below then replaces this message with the generic
                                        // error constant.
                                        errorString = Constants.XPlicaUnpackRecord + exDecodeEntityStep.Message + Constants.XPlicaServiceErrorSeperator;
                                    }

                                    if (old != null)
                                    {
                                        // Only the entity's first identifier is used.
                                        IIdentifier secondaryIdentifier = old.Entity.GetIdentifiers()[0];
                                        var type = secondaryIdentifier.IdentifierType;
                                        string name = secondaryIdentifier.Name;

                                        // When the name is wrapped in the two constants, every
                                        // occurrence of both is removed, because Replace is not
                                        // limited to the ends of the string.
                                        if (name.StartsWith(Constants.XPlicaBRACKTO) && name.EndsWith(Constants.XPlicaServiceErrorSeperator))
                                        {
                                            name = name.Replace(Constants.XPlicaBRACKTO, "").Replace(Constants.XPlicaServiceErrorSeperator, "");
                                        }

                                        lobSystemDetail = new LobSystemDetails();
                                        lobSystemDetail.PropertyFieldName = name;
                                        lobSystemDetail.PropertyFieldKey = old[name].ToString();
                                        // The identifier value is re-encoded on its own and
                                        // compared with the input ignoring case. For an entity
                                        // with a single identifier this reproduces the input, and
                                        // any difference leads to the else branch, which reports
                                        // the entity's identifier count.
                                        lobSystemDetail.EncodedPropertyFieldKey = EntityInstanceIdEncoder.EncodeEntityInstanceId(new object[] { old[name] });

                                        if (string.Equals(lobSystemDetail.EncodedPropertyFieldKey, encodedIdentifier, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            // The record is fetched again through its own
                                            // identity, and the first SpecificFinder method
                                            // instance, in collection order, supplies the view
                                            // name.
                                            IEntityInstance current = entity.FindSpecific(old.GetIdentity(), lobSystemInstance);
                                            ICollection<IMethodInstance> mis = entity.GetMethodInstances(MethodInstanceType.SpecificFinder).Values;
                                            string viewName = string.Empty;
                                            foreach (var mi in mis)
                                            {
                                                viewName = mi.Name;
                                                break;
                                            }
                                            if (string.IsNullOrEmpty(viewName))
                                            {
                                                errorString = Constants.XPlicaServiceFindViewRetrieve;
                                            }
                                            else
                                            {
                                                var fields = entity.GetSpecificFinderView(viewName).Fields;
                                                string tagValue = "";
                                                // Each field is formatted by GetFormatted and
                                                // converted to text, and a field that fails is
                                                // skipped without a message.
                                                foreach (var field1 in fields)
                                                {
                                                    tagValue = "";
                                                    try
                                                    {
                                                        tagValue = Convert.ToString(current.GetFormatted(field1));
                                                        lobSystemDetail.SecondaryBdcValues.Add(new SecondaryBdcDetails(field1.Name, tagValue));
                                                    }
                                                    catch
                                                    {

                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            errorString = Constants.XPlicaServiceMultipleEntity + old.Entity.GetIdentifierCount().ToString();
                                        }
                                    }
                                    else
                                    {
                                        errorString = Constants.XPlicaServiceError;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                errorString = Constants.XPlicaDatabaseBacked + ex.Message + Constants.XPlicaServiceErrorSeperator;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        errorString = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
                    }
                }
            }
            catch (Exception ex)
            {
                // Reached by failures outside the inner catches, such as an invalid url passed to
                // the SPSite constructor; the fault carries only the raw message.
                throw new SoapException(ex.Message, SoapException.ClientFaultCode);
            }
            // Any recorded message, including the missing-view one, discards the partly filled
            // result and raises a fault.
            if (!string.IsNullOrEmpty(errorString))
            {
                throw new SoapException(errorString, SoapException.ClientFaultCode);
            }

            return lobSystemDetail;
        }

        /// <summary>
        /// Flattens every term set of every group of every term store visible to the current site
        /// into one list, each entry carrying its group and term store names and GUIDs. A failure
        /// in one term store is recorded and the loop continues. Any recorded error still raises a
        /// fault at the end, and the list is then discarded.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public List<TermSetDetails> GetTermSetInformation()
        {
            string errorString = string.Empty;
            List<TermSetDetails> termSetDetailsCollection = new List<TermSetDetails>();

            try
            {
                using (SPSite site = SPContext.Current.Site)
                {
                    try
                    {
                        // The session is created for the current site and enumerates the term
                        // stores available to it.
                        TaxonomySession taxonomySession = new TaxonomySession(site);
                        string termStoreName = string.Empty;
                        string termStoreGUID = string.Empty;

                        foreach (TermStore termStore in taxonomySession.TermStores)
                        {
                            try
                            {
                                #region TermStore level fields
                                termStoreName = termStore.Name;
                                termStoreGUID = termStore.Id.ToString();

                                string groupName = string.Empty;
                                string groupGUID = string.Empty;
                                #endregion

                                foreach (Group termStoreGroup in termStore.Groups)
                                {
                                    #region Group level fields
                                    groupName = termStoreGroup.Name;
                                    groupGUID = termStoreGroup.Id.ToString();

                                    string termSetName = string.Empty;
                                    string termSetGUID = string.Empty;
                                    #endregion
                                    foreach (TermSet termSet in termStoreGroup.TermSets)
                                    {
                                        #region TermSet level fields
                                        termSetName = termSet.Name;
                                        termSetGUID = termSet.Id.ToString();

                                        // Group and term store values are carried down into each
                                        // term set entry.
                                        TermSetDetails termSetDetails = new TermSetDetails(termSetName, termSetGUID, groupName, groupGUID, termStoreName, termStoreGUID);
                                        termSetDetailsCollection.Add(termSetDetails);
                                        #endregion
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Recorded per term store; a later term store that fails
                                // overwrites this message.
                                errorString = Constants.XPlicaServiceTermStoreTermSet + ex.Message + Constants.XPlicaServiceErrorSeperator;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        errorString = Constants.XPlicaServiceTermstoreTaxonomy + ex.Message + Constants.XPlicaServiceErrorSeperator;
                    }
                }
            }
            catch (Exception ex)
            {
                errorString = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
            }

            if (!string.IsNullOrEmpty(errorString))
            {
                throw new SoapException(errorString, SoapException.ClientFaultCode);
            }

            return termSetDetailsCollection;
        }

        /// <summary>
        /// Lists external content types from the farm's BDC service for the current site's service
        /// context. For each entity matched by the pattern constant it returns the name, the
        /// namespace, the system's default display name, and the names of the fields in the finder
        /// view named by a constant. A failure for one entity aborts the whole loop and raises a
        /// fault.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public List<ExternalContentTypeDetails> GetExternalContentTypeInformation()
        {
            string errorString = string.Empty;
            List<ExternalContentTypeDetails> detailsList = new List<ExternalContentTypeDetails>();
            try
            {
                SPSite site = SPContext.Current.Site;
                try
                {
                    SPServiceContext context = SPServiceContext.GetContext(site);
                    try
                    {
                        // The BdcService is taken from the local farm's service collection, unlike
                        // GetBdcFilters, which constructs one.
                        BdcService service = SPFarm.Local.Services.GetValue<BdcService>();
                        DatabaseBackedMetadataCatalog dbCatalog = service.GetDatabaseBackedMetadataCatalog(context);

                        foreach (IEntity entity in dbCatalog.GetEntities(Constants.XPlicaServiceBRACKS))
                        {
                            List<string> externalContentTypeSecondaryFields = new List<string>();
                            // Fields come from the finder view named by a constant; an entity
                            // without that view throws and ends the loop.
                            foreach (IField parentField in entity.GetFinderView(Constants.XPlicaFinderViewAttributeName).Fields)
                            {
                                externalContentTypeSecondaryFields.Add(parentField.Name);
                            }
                            ExternalContentTypeDetails externalContentTypeObject = new ExternalContentTypeDetails(entity.Name, entity.Namespace, entity.GetLobSystem().GetDefaultDisplayName(),externalContentTypeSecondaryFields);
                            detailsList.Add(externalContentTypeObject);
                        }
                    }
                    catch (Exception ex)
                    {
                        errorString = Constants.XPlicaServicebusinessApp + ex.Message + Constants.XPlicaServiceErrorSeperator;
                    }
                }
                catch (Exception ex)
                {
                    errorString = Constants.XPlicaServicebusinessContext + ex.Message + Constants.XPlicaServiceErrorSeperator;
                }
            }
            catch (Exception ex)
            {
                errorString = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
            }

            if (!string.IsNullOrEmpty(errorString))
            {
                throw new SoapException(errorString, SoapException.ClientFaultCode);
            }

            return detailsList;
        }

        /// <summary>
        /// Activates the feature with the given GUID at site collection scope when it is not
        /// already active there. Returns an empty string on success or when the feature is already
        /// active, and otherwise the exception message, for example for text that is not a GUID; it
        /// never faults.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public string ActivateSiteCollectionFeature(string guid)
        {
            string errorString = string.Empty;
            try
            {
                // The indexer returns null for a feature that is not active, which is the only
                // case that calls Add.
                SPFeature existingFeature = SPContext.Current.Site.Features[new Guid(guid)];
                if (existingFeature == null)
                {
                    SPContext.Current.Site.Features.Add(new Guid(guid));
                }
            }
            catch (Exception ex)
            {
                errorString = ex.Message;
            }
            return errorString;
        }

        /// <summary>
        /// Same as ActivateSiteCollectionFeature, but for the current web's feature collection.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public string ActivateSiteFeature(string guid)
        {
            string errorString = string.Empty;
            try
            {
                SPFeature existingFeature = SPContext.Current.Web.Features[new Guid(guid)];
                if (existingFeature == null)
                {
                    SPContext.Current.Web.Features.Add(new Guid(guid));
                }
            }
            catch (Exception ex)
            {
                errorString = ex.Message;
            }
            return errorString;
        }

        /// <summary>
        /// Maps feature titles to the IDs of farm feature definitions that are visible and scoped
        /// to the site collection. Each title is matched against every definition's title in the
        /// current culture, ignoring case. Titles that are hidden, wrongly scoped, unmatched or
        /// unreadable add a line to errorMessage instead of an ID; duplicates appear once, and no
        /// fault is thrown.
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<string> GetSiteFeatureIds(List<string> featureCollection, out string errorMessage)
        {
            errorMessage = string.Empty;
            List<string> siteFeatureIdCollection = new List<string>();

            try
            {
                SPSite site = SPContext.Current.Site;
                try
                {
                    SPFeatureDefinitionCollection featureDefinitions = site.WebApplication.Farm.FeatureDefinitions;
                    bool siteFeatureAvailable;
                    string featureTitle;

                    foreach (string availableSiteFeatureTitle in featureCollection)
                    {
                        // Reset for each requested title; it records whether any definition
                        // matched or failed while being read.
                        siteFeatureAvailable = false;
                        foreach (SPFeatureDefinition df in featureDefinitions)
                        {
                            featureTitle = string.Empty;
                            try
                            {
                                featureTitle = df.GetTitle(CultureInfo.CurrentCulture);
                                if (string.Equals(availableSiteFeatureTitle, featureTitle, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // A title requested twice, or two titles resolving to the same
                                    // definition, yields a single ID and no message on the repeat.
                                    if (!siteFeatureIdCollection.Contains(df.Id.ToString()))
                                    {
                                        if (df.Hidden)
                                        {
                                            errorMessage = errorMessage + Constants.XPlicaServiceHidden + availableSiteFeatureTitle + Constants.XPlicaServiceHiddenExplan;
                                        }
                                        else if (df.Scope != SPFeatureScope.Site)
                                        {
                                            errorMessage = errorMessage + Constants.XPlicaServiceNotSite + availableSiteFeatureTitle + Constants.XPlicaServiceHiddenExplan;
                                        }
                                        else
                                        {
                                            siteFeatureIdCollection.Add(df.Id.ToString());
                                        }
                                    }
                                    siteFeatureAvailable = true;
                                    // The first matching definition decides; later definitions
                                    // with the same title are not examined.
                                    break;
                                }
                            }
                            catch (Exception ex)
                            {
                                // A definition whose title cannot be read marks the title as
                                // found, so no not-found message follows, but the scan continues
                                // with the next definition.
                                errorMessage = errorMessage + availableSiteFeatureTitle + ex.Message + Constants.XPlicaServiceErrorSeperatorLine;
                                siteFeatureAvailable = true;
                            }
                        }

                        if (!siteFeatureAvailable)
                        {
                            errorMessage = errorMessage + Constants.XPlicaServiceFeatureNotExists + availableSiteFeatureTitle + Constants.XPlicaServiceHiddenExplan;
                        }
                    }
                }
                catch (Exception exFeatures)
                {
                    // Assigned rather than appended, so this replaces the per-title messages
                    // gathered so far.
                    errorMessage = Constants.XPlicaServiceFeatureCollection + exFeatures.Message + Constants.XPlicaServiceErrorSeperator;
                }
            }
            catch (Exception ex)
            {
                errorMessage = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
            }

            return siteFeatureIdCollection;
        }

        /// <summary>
        /// Returns the IDs of all farm feature definitions that are not hidden and are scoped to
        /// the site collection, each once; definitions that cannot be read add their message to
        /// errorMessage.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public List<string> GetSiteFeatures(out string errorMessage)
        {
            errorMessage = string.Empty;
            List<string> siteFeatureIdCollection = new List<string>();

            try
            {
                SPSite site = SPContext.Current.Site;
                try
                {
                    SPFeatureDefinitionCollection featureDefinitions = site.WebApplication.Farm.FeatureDefinitions;
                    string siteFeatureId;

                    foreach (SPFeatureDefinition df in featureDefinitions)
                    {
                        try
                        {
                            siteFeatureId = df.Id.ToString();
                            // Contains guards against listing one definition twice.
                            if (!siteFeatureIdCollection.Contains(siteFeatureId))
                            {
                                if (!df.Hidden)
                                {
                                    if (df.Scope == SPFeatureScope.Site)
                                    {
                                        siteFeatureIdCollection.Add(siteFeatureId);
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            errorMessage = errorMessage + ex.Message + Constants.XPlicaServiceErrorSeperatorLine;
                        }
                    }
                }
                catch (Exception exFeatures)
                {
                    errorMessage = Constants.XPlicaServiceFeatureCollection + exFeatures.Message + Constants.XPlicaServiceErrorSeperator;
                }
            }
            catch (Exception ex)
            {
                errorMessage = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
            }

            return siteFeatureIdCollection;
        }

        /// <summary>
        /// Rewrites forward links in the file at fileUrl that point under sourceWebUrl so they
        /// point under the current web instead, and returns the accumulated error text, which is
        /// empty on success.
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public string ReplaceWebPageLinks(string sourceWebUrl, string fileUrl)
        {
            string errorString;
            errorString = string.Empty;

            try
            {
                SPWeb web = SPContext.Current.Web;

                try
                {
                    SPFile currentFile = web.GetFile(fileUrl);
                    if (currentFile != null)
                    {
                        try
                        {
                            if (currentFile != null && currentFile.ForwardLinks != null)
                            {
                                // Links are selected by a case-insensitive prefix match on their
                                // server-relative URL.
                                var allLinks = currentFile.ForwardLinks.Cast<SPLink>().Where(link => link.ServerRelativeUrl != null && link.ServerRelativeUrl.StartsWith(sourceWebUrl, StringComparison.InvariantCultureIgnoreCase));
                                if (allLinks != null && allLinks.Count() > 0)
                                {
                                    // The matches are copied into a list before any ReplaceLink
                                    // call, so the loop does not enumerate the live link
                                    // collection while links are changing.
                                    var allLinksList = allLinks.ToList();
                                    string updatedLink = string.Empty;
                                    foreach (SPLink currentLink in allLinksList)
                                    {
                                        // A link equal to sourceWebUrl itself is left untouched;
                                        // only longer links are rewritten.
                                        if (currentLink.ServerRelativeUrl.Length > sourceWebUrl.Length)
                                        {
                                            updatedLink = string.Empty;

                                            if (string.Equals(sourceWebUrl, Constants.XPlicaServiceServicePagesReplace))
                                            {
                                                // When sourceWebUrl equals the pages constant, the
                                                // current web's server-relative URL is put in front
                                                // of the link instead of replacing part of it.
                                                updatedLink = currentFile.Web.ServerRelativeUrl + currentLink.ServerRelativeUrl;
                                            }
                                            else
                                            {
                                                // Otherwise each occurrence of sourceWebUrl is
                                                // swapped for the current web's server-relative URL;
                                                // for example, sourceWebUrl followed by
                                                // /Pages/a.aspx becomes the current web's URL
                                                // followed by /Pages/a.aspx.
                                                updatedLink = currentLink.ServerRelativeUrl.Replace(sourceWebUrl, currentFile.Web.ServerRelativeUrl);
                                            }

                                            if (!string.Equals(updatedLink, string.Empty))
                                            {
                                                // ReplaceLink changes the file's stored link from
                                                // the old server-relative URL to the rewritten one.
                                                currentFile.ReplaceLink(currentLink.ServerRelativeUrl, updatedLink);
                                            }

                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception exForwardLoop)
                        {
                            // Messages are appended, so several failures can appear in the
                            // returned text.
                            errorString = errorString + exForwardLoop.Message;
                        }
                    }
                }
                catch (Exception exFileLevel)
                {
                    errorString = errorString + Constants.XPlicaServiceForwardLinkFile + exFileLevel.Message;
                }
            }
            catch (Exception ex)
            {
                errorString = errorString + Constants.XPlicaServiceWebInstance + ex.Message;
            }

            return errorString;
        }

        /// <summary>
        /// Returns the current web's template name and configuration number joined by a separator
        /// constant, for example the name STS with configuration 0. On failure it returns an empty
        /// string and puts the message in errorMessage.
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public string GetWebTemplate(string url, out string errorMessage)
        {
            string retVal = string.Empty;
            errorMessage = string.Empty;
            try
            {

                SPWeb web = SPContext.Current.Web;
                retVal = web.WebTemplate + Constants.XPlicaServiceSemiColon + web.Configuration;

            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                retVal = string.Empty;
            }

            return retVal;
        }

        /// <summary>
        /// Lists the alerts of the current web as AlertDetail objects, storing enum values as ints
        /// so CreateAlerts can cast them back. Per-alert failures are appended to errorMessage and
        /// that alert is left out; a failure before the list is created returns null.
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<AlertDetail> GetAlerts(out string errorMessage)
        {
            List<AlertDetail> returnList = null;
            errorMessage = string.Empty;
            try
            {
                SPWeb web = SPContext.Current.Web;
                returnList = new List<AlertDetail>();
                AlertDetail alertIndividualDetail;
                foreach (SPAlert singleAlert in web.Alerts)
                {
                    try
                    {
                        alertIndividualDetail = new AlertDetail();
                        alertIndividualDetail.Title = singleAlert.Title;
                        alertIndividualDetail.AlertType = (int)singleAlert.AlertType;
                        alertIndividualDetail.ListName = singleAlert.List.Title;
                        // ItemID is filled only for item alerts, MatchID only for custom alerts,
                        // and DynamicRecipients for every non-custom type.
                        if (alertIndividualDetail.AlertType == (int)SPAlertType.Item)
                        {
                            alertIndividualDetail.ItemID = singleAlert.ItemID;
                        }
                        if (alertIndividualDetail.AlertType == (int)SPAlertType.Custom)
                        {
                            alertIndividualDetail.MatchID = singleAlert.MatchId.ToString();
                        }
                        else
                        {
                            alertIndividualDetail.DynamicRecipients = singleAlert.DynamicRecipient;
                        }
                        if (singleAlert.User != null)
                        {
                            alertIndividualDetail.UserName = singleAlert.User.LoginName;
                        }
                        alertIndividualDetail.AlertFrequency = (int)singleAlert.AlertFrequency;
                        alertIndividualDetail.AlertStatus = (int)singleAlert.Status;
                        alertIndividualDetail.AlertTemplate = singleAlert.AlertTemplateName;
                        // AlertTime is read only when the frequency is above 0, the value for
                        // immediate delivery, so it is only filled for digest alerts.
                        if (alertIndividualDetail.AlertFrequency > 0)
                        {
                            alertIndividualDetail.AlertTime = singleAlert.AlertTime.ToString();
                        }
                        alertIndividualDetail.EventType = (int)singleAlert.EventType;
                        alertIndividualDetail.DeliveryChannel = (int)singleAlert.DeliveryChannels;
                        alertIndividualDetail.AlwaysNotify = singleAlert.AlwaysNotify;
                        alertIndividualDetail.Filter = singleAlert.Filter;
                        returnList.Add(alertIndividualDetail);
                    }
                    catch (Exception exFetchSpAlertInstance)
                    {
                        errorMessage = errorMessage + singleAlert.Title + exFetchSpAlertInstance.Message + Constants.XPlicaServiceErrorSeperatorLine;
                    }
                }
            }
            catch (Exception exWebInstance)
            {
                // Replaces any per-alert messages; returnList keeps the alerts read so far unless
                // the failure came before it was created.
                errorMessage = exWebInstance.Message;
            }

            return returnList;
        }

        /// <summary>
        /// Creates one alert per AlertDetail in the current web, following each detail's Conflict
        /// setting for existing alerts of the same user with the same title and type. It returns
        /// error lines and reports progress through status and skipped or failed details through
        /// logMessage; no fault is thrown.
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public List<string> CreateAlerts(List<AlertDetail> details, out string logMessage, out List<string> status)
        {
            List<string> errorMessages = new List<string>();
            status = new List<string>();
            logMessage = string.Empty;

            try
            {
                SPWeb web = SPContext.Current.Web;
                // list and user are declared outside the loop and reassigned only when a detail
                // names a list or a user, so a detail without one uses the value left by an
                // earlier detail.
                SPList list = null;
                SPUser user = null;
                // IDs of alerts deleted during this call, so a later detail does not try to delete
                // them again.
                List<string> tempDeleteCollection = new List<string>();
                // IDs of alerts created during this call, so later details with the same title do
                // not treat them as pre-existing conflicts.
                List<string> tempUpdateCollection = new List<string>();

                foreach (AlertDetail detail in details)
                {
                    try
                    {
                        if (!string.IsNullOrEmpty(detail.ListName))
                        {
                            list = web.Lists[detail.ListName];
                        }
                        SPAlert currentAlert = null;
                        try
                        {
                            // The template collection is built from the web application's web
                            // service.
                            SPAlertTemplateCollection alertTempl = new SPAlertTemplateCollection(web.Site.WebApplication.WebService);
                            // A template name that is not in the collection gives null, and the
                            // detail is reported as an error instead of being created.
                            SPAlertTemplate templ = alertTempl[detail.AlertTemplate];
                            if (templ != null)
                            {
                                #region alert creation
                                try
                                {
                                    if (detail.UserName != null)
                                    {
                                        // The indexer throws for an unknown login name, which the
                                        // creation catch reports for this detail.
                                        user = web.AllUsers[detail.UserName];
                                    }
                                    if (user != null)
                                    {
                                        // Conflicts are the user's alerts with exactly the same
                                        // title, compared case-sensitively, and the same alert
                                        // type.
                                        var existingAlerts = user.Alerts.Cast<SPAlert>().Where(alrt => alrt.Title.Equals(detail.Title) && (int)alrt.AlertType == detail.AlertType);
                                        if (existingAlerts != null && existingAlerts.Count() > 0)
                                        {
                                            // Skip: an existing alert that was not created during
                                            // this call makes the detail report that it already
                                            // exists, and the loop moves on without creating
                                            // anything.
                                            if (detail.Conflict == ConflictType.Skip)
                                            {
                                                if (!tempUpdateCollection.Contains(existingAlerts.First().ID.ToString()))
                                                {
                                                    status.Add(detail.Title + Constants.XPlicaServiceAlertAlreadyExists);
                                                    continue;
                                                }
                                            }
                                            else if (detail.Conflict == ConflictType.Merge)
                                            {
                                                // Merge only adds a status line; a new alert is
                                                // still created next to the existing one.
                                                if (!tempUpdateCollection.Contains(existingAlerts.First().ID.ToString()))
                                                {
                                                    status.Add(detail.Title + Constants.XPlicaServiceAlertMerge);
                                                }
                                            }
                                            else
                                            {
                                                // Replace: existing alerts not created in this call
                                                // are deleted, each at most once, before the new
                                                // alert is created. For example, with two old
                                                // matching alerts, both are deleted, their IDs are
                                                // recorded, and one status line is added.
                                                if (!tempUpdateCollection.Contains(existingAlerts.First().ID.ToString()))
                                                {
                                                    bool deleteAlertFlag = false;
                                                    try
                                                    {
                                                        foreach (SPAlert del in existingAlerts)
                                                        {
                                                            if (!tempUpdateCollection.Contains(del.ID.ToString()))
                                                            {
                                                                if (!tempDeleteCollection.Contains(del.ID.ToString()))
                                                                {
                                                                    web.Alerts.Delete(del.ID);
                                                                    deleteAlertFlag = true;
                                                                    if (!tempDeleteCollection.Contains(del.ID.ToString()))
                                                                    {
                                                                        tempDeleteCollection.Add(del.ID.ToString());
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                    catch (Exception)
                                                    {
                                                        // If a delete fails, this detail is abandoned
                                                        // without a message and the loop moves to the next
                                                        // detail.
                                                        continue;
                                                    }
                                                    if (deleteAlertFlag)
                                                    {
                                                        status.Add(detail.Title + Constants.XPlicaServiceAlertDelete);
                                                    }
                                                }
                                            }
                                        }

                                        if (currentAlert == null)
                                        {
                                            // Alerts.Add returns a new alert object that is stored
                                            // only when Update is called.
                                            currentAlert = web.Alerts.Add();
                                        }

                                        currentAlert.User = user;
                                        currentAlert.Title = detail.Title;
                                        currentAlert.AlertType = (SPAlertType)detail.AlertType;

                                        // List and item alerts need a resolved list; custom alerts
                                        // use MatchID, which must be GUID text or the creation
                                        // catch fires.
                                        if (currentAlert.AlertType == SPAlertType.List && list != null)
                                        {
                                            currentAlert.List = list;
                                        }
                                        else if (currentAlert.AlertType == SPAlertType.Item && list != null)
                                        {
                                            currentAlert.Item = list.GetItemById(detail.ItemID);
                                        }
                                        else if (currentAlert.AlertType == SPAlertType.Custom)
                                        {
                                            currentAlert.MatchId = new Guid(detail.MatchID);
                                        }
                                        currentAlert.AlertTemplate = templ;
                                        currentAlert.AlertFrequency = (SPAlertFrequency)detail.AlertFrequency;
                                        // DynamicRecipient is set only for alert types whose
                                        // numeric value is below Custom.
                                        if (detail.AlertType < (int)SPAlertType.Custom)
                                        {
                                            currentAlert.DynamicRecipient = detail.DynamicRecipients;
                                        }
                                        if (detail.AlertFrequency > 0)
                                        {
                                            // AlertTime is parsed with the server's current
                                            // culture, and only for non-immediate frequencies.
                                            currentAlert.AlertTime = DateTime.Parse(detail.AlertTime);
                                        }
                                        currentAlert.Status = (SPAlertStatus)detail.AlertStatus;
                                        currentAlert.EventType = (SPEventType)detail.EventType;
                                        currentAlert.DeliveryChannels = (SPAlertDeliveryChannels)detail.DeliveryChannel;
                                        currentAlert.AlwaysNotify = detail.AlwaysNotify;
                                        currentAlert.Filter = detail.Filter;

                                        try
                                        {
                                            // Update(false) saves the alert without sending the
                                            // creation notice to its user.
                                            currentAlert.Update(false);
                                            if (!tempUpdateCollection.Contains(currentAlert.ID.ToString()))
                                            {
                                                tempUpdateCollection.Add(currentAlert.ID.ToString());
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            // A failed save is reported as an error line, and the
                                            // alert's ID is not recorded.
                                            errorMessages.Add(detail.Title + Constants.XPlicaServiceAlertUpdate + ex.Message + Constants.XPlicaServiceErrorSeperator);
                                        }
                                    }
                                }
                                catch (Exception exCreateAlert)
                                {
                                    errorMessages.Add(detail.Title + Constants.XPlicaServiceCreateAlertBlock + exCreateAlert.Message + Constants.XPlicaServiceErrorSeperator);
                                }
                                #endregion
                            }
                            else
                            {
                                errorMessages.Add(detail.Title + Constants.XPlicaServiceAlertAssignTemplate + detail.AlertTemplate + Constants.XPlicaServiceTemplateAlert);
                            }
                        }
                        catch (Exception exAssignValues)
                        {
                            // Failures while building the template collection or looking up the
                            // template are written to logMessage, and the detail is skipped.
                            logMessage = logMessage + Constants.XPlicaServiceFieldNotUpdate + detail.Title + Constants.XPlicaServiceErrorSeperator + exAssignValues.Message + Constants.XPlicaServiceErrorSeperatorLine;
                        }
                    }
                    catch (Exception exAlert)
                    {
                        // Failures before the template step, such as an unknown list name, are
                        // logged here as a skipped creation.
                        logMessage = logMessage + Constants.XPlicaServiceSkipCreation + detail.Title + Constants.XPlicaServiceErrorSeperator + exAlert.Message + Constants.XPlicaServiceErrorSeperatorLine;
                    }
                }
            }
            catch (Exception ex)
            {
                errorMessages.Add(Constants.XPlicaServiceBaseWeb + ex.Message + Constants.XPlicaServiceErrorSeperator);
            }

            return errorMessages;
        }

        /// <summary>
        /// Links the meeting workspace subsite titled WorkSpaceTitle to item itemId of list listId
        /// through SPMeeting.LinkWithEvent. It then deletes the items of the workspace's meeting
        /// events list that match the meeting instance id found in the response. Versioning on the
        /// parent list is switched off meanwhile and restored in the finally block, and the method
        /// returns the LinkWithEvent response with any error text in errorMessage.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public string LinkWithMeeting(string WorkSpaceTitle, string listId, int itemId, out string errorMessage)
        {
            errorMessage = string.Empty;
            string response = string.Empty;
            SPWeb WorkSpaceWeb = null;
            SPList parentList = null;
            bool IsParentVersionEnabled = false;
            try
            {
                SPWeb topLevelWeb = SPContext.Current.Web;
                SPQuery qTemp = new SPQuery();


                // The first direct subweb whose title matches exactly is used; with no match the
                // link step is skipped, but versioning is still toggled.
                foreach (SPWeb iterWeb in topLevelWeb.Webs)
                {
                    if (iterWeb.Title == WorkSpaceTitle)
                    {
                        WorkSpaceWeb = iterWeb;
                        break;
                    }
                }
                // listId is parsed as a GUID here; non-GUID text throws before versioning is
                // changed, so the finally block has nothing to restore.
                parentList = topLevelWeb.Lists[new Guid(listId)];
                // The original setting is remembered so the finally block re-enables versioning
                // only if it was on.
                IsParentVersionEnabled = parentList.EnableVersioning;
                if (parentList.EnableVersioning == true)
                {
                    // Versioning is switched off and saved before LinkWithEvent runs, and switched
                    // back on in the finally block.
                    parentList.EnableVersioning = false;
                    parentList.Update();
                }
                if (WorkSpaceWeb != null)
                {
                    SPMeeting mi = SPMeeting.GetMeetingInformation(WorkSpaceWeb);
                    if (mi != null)
                    {
                        // LinkWithEvent receives the top-level web, list id, item id and two
                        // constants, and its response text is then scanned for the meeting
                        // instance marker.
                        response = mi.LinkWithEvent(topLevelWeb, listId, itemId, Constants.XPlicaServiceLib, Constants.XPlicaServiceLinkMeetingWS);

                        if (!string.Equals(response, string.Empty))
                        {
                            if (response.Contains(Constants.XPlicaServiceMeetingIDOWS))
                            {
                                // Drops everything up to and including the first character of the
                                // last occurrence of the bracket constant, then parses the rest as
                                // an invariant-culture integer; non-numeric text throws into the
                                // outer catch.
                                string temp2 = response.Remove(0, response.LastIndexOf(Constants.XPlicaServiceMeetingIDBCKS) + 1);
                                qTemp.MeetingInstanceId = int.Parse(temp2, CultureInfo.InvariantCulture);
                            }
                            else
                            {
                                // Without the marker in the response, the query uses instance id
                                // -2.
                                qTemp.MeetingInstanceId = -2;
                            }
                            // TryGetList returns null when the workspace has no list with that
                            // title, which skips the deletion.
                            SPList parentMeetingList = WorkSpaceWeb.Lists.TryGetList(Constants.XPlicaServiceLinkMeetingEvents);
                            if (parentMeetingList != null)
                            {
                                SPListItemCollection itemColl = parentMeetingList.GetItems(qTemp);
                                try
                                {
                                    if (itemColl != null)
                                    {
                                        // Deleting index 0 as many times as there were items
                                        // removes them all, because each delete shifts the rest
                                        // down; with 3 items, index 0 is deleted three times.
                                        for (int iter = itemColl.Count, iterIndex = 0; iterIndex < iter; iterIndex++)
                                        {
                                            itemColl.Delete(0);
                                        }
                                    }
                                }
                                catch (Exception exParentCount)
                                {
                                    errorMessage = exParentCount.Message;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
            }
            finally
            {
                if (IsParentVersionEnabled == true)
                {
                    try
                    {
                        parentList.EnableVersioning = true;
                        parentList.Update();
                    }
                    catch (Exception exRestore)
                    {
                        // A restore failure overwrites any earlier error message.
                        errorMessage = exRestore.Message;
                    }
                }
            }

            return response;
        }

        /// <summary>
        /// Returns the server's machine name, with any failure text in errorMessage.
        /// </summary>
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public string GetHostName(out string errorMessage)
        {
            string retVal = string.Empty;
            errorMessage = string.Empty;
            try
            {
                retVal = Environment.MachineName;
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
            }

            return retVal;
        }

        /// <summary>
        /// Searches every term set in every group of every term store for terms whose label matches
        /// termLabel in the store's default language, either exactly or as a prefix. Each match is
        /// returned with its GUID, name, group/term set/term path and site-local WSS id.
        /// resultCollectionSize limits each term set's search, so three term sets with a size of 10
        /// can return up to 30 terms, and any failure discards the results and faults.
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<TermDetails> GetTermsByLabel(Guid listGuid, string fieldName, string termLabel, bool exactMatch, int resultCollectionSize)
        {
            List<TermDetails> termDetails = new List<TermDetails>();
            string errorString = string.Empty;

            try
            {
                SPSite site = SPContext.Current.Site;
                try
                {
                    try
                    {
                        TaxonomySession session = new TaxonomySession(site);

                        TermStoreCollection coll = session.TermStores;

                        try
                        {
                            foreach (TermStore currentTermStore in coll)
                            {
                                // Term stores without groups are skipped.
                                if (currentTermStore != null && currentTermStore.Groups.Count > 0)
                                {
                                    foreach (Group currentTermStoreGroup in currentTermStore.Groups)
                                    {
                                        foreach (TermSet currentTermSet in currentTermStoreGroup.TermSets)
                                        {
                                            // GetTerms receives the label, the language, false to
                                            // match any label rather than only the default one,
                                            // the match option, the size limit, and false to keep
                                            // unavailable terms.
                                            foreach (Term currentTerm in currentTermSet.GetTerms(termLabel, currentTermStore.DefaultLanguage, false, exactMatch ? StringMatchOption.ExactMatch : StringMatchOption.StartsWith, resultCollectionSize, false))
                                            {
                                                Guid currentGuid = currentTerm.Id;
                                                string currentTermGuid = currentGuid.ToString();
                                                string currentTermLabel = currentTerm.Name;
                                                // The path starts with the group and term set names,
                                                // joined by the separator constant, followed by the
                                                // term's own path.
                                                string currentPathWithGroup = currentTermStoreGroup.Name + Constants.XPlicaServiceTerm + currentTermSet.Name + Constants.XPlicaServiceTerm + currentTerm.GetPath();

                                                // A failure to resolve the WSS id aborts the whole
                                                // search through the term store catch.
                                                int currentWssId = GetWssIdOfTerm(currentTermStore.Id, currentTermSet.Id, currentGuid);
                                                TermDetails td = new TermDetails(currentTermGuid, currentTermLabel, currentPathWithGroup, currentWssId.ToString());
                                                termDetails.Add(td);
                                            }
                                        }
                                    }

                                }
                            }

                        }
                        catch (Exception ex)
                        {
                            errorString = Constants.XPlicaServiceTermStore + ex.Message + Constants.XPlicaServiceErrorSeperator;
                        }
                    }
                    catch (Exception exSession)
                    {
                        errorString = Constants.XPlicaServiceTermstoreTaxonomy + exSession.Message + Constants.XPlicaServiceErrorSeperator;
                    }
                }
                catch (Exception exSite)
                {
                    errorString = Constants.XPlicaServiceTaxonomy + exSite.Message + Constants.XPlicaServiceErrorSeperator;
                }
            }
            catch (Exception ex)
            {
                errorString = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
            }

            if (!string.IsNullOrEmpty(errorString))
            {
                throw new SoapException(errorString, SoapException.ClientFaultCode);
            }

            return termDetails;
        }

        /// <summary>
        /// Returns the site's WSS id for a term, or -1 when the site has none.
        /// TaxonomyField.GetWssIdsOfTerm reads the site collection's taxonomy hidden list, which
        /// holds an entry only for terms already used there; descendants are excluded and at most
        /// one id is requested.
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public int GetWssIdOfTerm(Guid sspId, Guid termSetId, Guid termId)
        {
            SPSite site = SPContext.Current.Site;

            int retVal = -1;
            // The second constructor argument asks the session to refresh its cache, so recently
            // committed terms are visible.
            TaxonomySession session = new TaxonomySession(site, true);

            // The store is found through TermStoreManager by the given id.
            TermStore termStore = TermStoreManager.GetTermStore(session, sspId);


            int[] Ids = TaxonomyField.GetWssIdsOfTerm(site, termStore.Id, termSetId, termId, false, 1);

            if (Ids.Length > 0)
            {
                retVal = Ids[0];
            }

            return retVal;
        }
        /// <summary>
        /// Set the details with the parent value node and add child terms based on the hierarchy values
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public TermDetails AddTerms(Guid listGuid, string fieldName, Guid parentID, string termsHierarchy)
        {
            // The term store and term set are taken from the taxonomy field named fieldName in
            // list listGuid. Each segment of termsHierarchy is created under the term before it,
            // starting at parentID, and only the last created term is committed and returned.
            Guid sspId;
            Guid termSetId;

            bool processOk = true;
            TermDetails termDetails = null;
            string errorString = string.Empty;

            try
            {
                SPSite site = SPContext.Current.Site;

                try
                {

                    SPWeb oWeb = SPContext.Current.Web;
                    try
                    {
                        SPServiceContext context = SPServiceContext.GetContext(site);
                        SPList list = oWeb.Lists[listGuid];
                        SPField field = list.Fields.GetFieldByInternalName(fieldName);
                        TaxonomyField tf = (TaxonomyField)field;

                        TaxonomySession session = new TaxonomySession(site, true);


                        sspId = tf.SspId;
                        termSetId = tf.TermSetId;

                        TermStore termStore = TermStoreManager.GetTermStore(session, sspId);

                        TermSet termSet = termStore.GetTermSet(termSetId);

                        // GetTerm returns null for an id that is not in this term set, in which
                        // case the first segment is created at the term set's root.
                        Term parentTerm = termSet.GetTerm(parentID);

                        try
                        {
                            Term addedChildTerm = null;

                            // Splitting drops empty segments, so a leading, trailing or doubled
                            // separator adds no term. With segments A, B and C, A is created under
                            // the parent, B under A and C under B, and C is returned.
                            string[] childTermsArray = termsHierarchy.Split(new string[] { Constants.XPlicaServiceSlash }, StringSplitOptions.RemoveEmptyEntries);
                            foreach (string childTerm in childTermsArray)
                            {
                                try
                                {
                                    // there is no term directly available, create new term
                                    if (parentTerm == null)
                                    {

                                        addedChildTerm = termSet.CreateTerm(childTerm, termStore.DefaultLanguage);
                                        // From the first creation on, parentTerm is never null
                                        // again, so every later segment nests under the previous
                                        // one.
                                        parentTerm = addedChildTerm; // for the next child term i.e. to add as subchild

                                    }
                                    //If the term is available as direct child or as subchild - add the term as child of available term
                                    else if (parentTerm != null)
                                    {
                                        addedChildTerm = parentTerm.CreateTerm(childTerm, termStore.DefaultLanguage);
                                        parentTerm = addedChildTerm; // for the next child term i.e. to add as subchild
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A creation failure stops the chain, and because processOk is
                                    // now false, nothing is committed.
                                    errorString = Constants.XPlicaServiceAppTerm + childTerm + Constants.XPlicaServiceMayExist + ex.Message;
                                    processOk = false;
                                    break;
                                }
                            }
                            // Commit and lookup run only when every segment was created and at
                            // least one segment existed; an empty hierarchy returns null without
                            // an error.
                            if (processOk && addedChildTerm != null)
                            {
                                // CommitAll stores all pending creations in one step, and
                                // FlushCache clears the cached store so the WSS id lookup sees the
                                // new term.
                                termStore.CommitAll();
                                termStore.FlushCache();

                                int wssID = -1;
                                try
                                {
                                    // A lookup failure leaves -1 instead of aborting the already
                                    // committed creation.
                                    wssID = GetWssIdOfTerm(sspId, termSetId, addedChildTerm.Id);
                                }
                                catch
                                {
                                    wssID = -1;
                                }

                                // The returned path comes from GetPath alone, without the group
                                // and term set prefix that GetTermsByLabel adds.
                                termDetails = new TermDetails(addedChildTerm.Id.ToString(), addedChildTerm.Name, addedChildTerm.GetPath(), wssID.ToString());
                            }
                        }
                        catch (Exception ex)
                        {
                            processOk = false;
                            errorString = Constants.XPlicaServiceTermAdd + ex.Message + Constants.XPlicaServiceErrorSeperator;
                        }
                    }
                    catch (Exception ex)
                    {
                        processOk = false;
                        errorString = Constants.XPlicaServiceTermstoreTaxonomy + ex.Message + Constants.XPlicaServiceErrorSeperator;
                    }
                }
                catch (Exception ex)
                {
                    processOk = false;
                    errorString = Constants.XPlicaServiceTaxonomy + ex.Message + Constants.XPlicaServiceErrorSeperator;

                }
            }
            catch (Exception ex)
            {
                processOk = false;
                errorString = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
            }

            if (!string.IsNullOrEmpty(errorString))
            {
                throw new SoapException(errorString, SoapException.ClientFaultCode);
            }

            return termDetails;
        }

        /// <summary>
        /// Creates a document set named documentSetName in the folder at parentFolderURL, using the
        /// content type id given as text. defaultProvisioning is passed as DocumentSet.Create's
        /// provision-default-content flag, and no extra properties are set. Returns true or faults.
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public bool CreateDocumentSet(string parentFolderURL, string documentSetID, string documentSetName, bool defaultProvisioning)
        {
            bool processOk = false;
            string errorString = string.Empty;

            try
            {
                SPSite site = SPContext.Current.Site;

                try
                {
                    SPWeb web = SPContext.Current.Web;
                    try
                    {
                        SPFolder parentFolder = web.GetFolder(parentFolderURL);
                        // SPContentTypeId parses the hexadecimal id string, and malformed text
                        // throws into the document set catch.
                        SPContentTypeId docSetContentTypeId = new SPContentTypeId(documentSetID);
                        DocumentSet thisDocumentSet = DocumentSet.Create(parentFolder, documentSetName, docSetContentTypeId, null, defaultProvisioning);
                        if (thisDocumentSet != null)
                        {
                            processOk = true;
                        }
                    }
                    catch (Exception ex)
                    {
                        processOk = false;
                        errorString = Constants.XPlicaServiceDocSet + ex.Message + Constants.XPlicaServiceErrorSeperator;
                    }
                }
                catch (Exception ex)
                {
                    processOk = false;
                    errorString = Constants.XPlicaServiceTaxonomy + ex.Message + Constants.XPlicaServiceErrorSeperator;
                }
            }
            catch (Exception ex)
            {
                processOk = false;
                errorString = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
            }

            if (!string.IsNullOrEmpty(errorString))
            {
                throw new SoapException(errorString, SoapException.ClientFaultCode);
            }

            return processOk;
        }

        /// <summary>
        /// Returns the URLs that the Document ID service finds for documentID in the site
        /// collection at siteURL; none gives an empty list, and failures fault.
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<string> FindUrlsById(string siteURL, string documentID)
        {
            string errorString = string.Empty;
            List<string> docIDsURL = new List<string>();

            try
            {
                using (SPSite mySite = new SPSite(siteURL))
                {
                    try
                    {
                        // The Document ID service searches the site collection for documents
                        // carrying this id.
                        string[] tempURLCollection = DocumentId.FindUrlsById(mySite, documentID);
                        if (tempURLCollection.Length > 0)
                        {
                            docIDsURL.AddRange(tempURLCollection);
                        }
                    }
                    catch (Exception ex)
                    {
                        errorString = Constants.XPlicaServicedocIdURL + ex.Message + Constants.XPlicaServiceErrorSeperator;
                    }
                }
            }
            catch (Exception ex)
            {
                errorString = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
            }

            if (!string.IsNullOrEmpty(errorString))
            {
                throw new SoapException(errorString, SoapException.ClientFaultCode);
            }

            return docIDsURL;
        }

        /// <summary>
        /// Returns the drop-off library URL configured for content routing on the web at webURL.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public string GetDropOffLibraryUrl(string webURL)
        {
            string errorString = string.Empty;
            string tempDropOffLibraryURL = string.Empty;

            try
            {
                using (SPSite mySite = new SPSite(webURL))
                {
                    try
                    {
                        using (SPWeb myWeb = mySite.OpenWeb())
                        {
                            try
                            {
                                EcmDocumentRoutingWeb ecmRouterWeb = new EcmDocumentRoutingWeb(myWeb);
                                tempDropOffLibraryURL = ecmRouterWeb.DropOffZoneUrl;
                            }
                            catch (Exception ex)
                            {
                                tempDropOffLibraryURL = string.Empty;
                                errorString = Constants.XPlicaServiceDocIdDrop + ex.Message + Constants.XPlicaServiceErrorSeperator;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        tempDropOffLibraryURL = string.Empty;
                        errorString = Constants.XPlicaServiceTaxonomy + ex.Message + Constants.XPlicaServiceErrorSeperator;
                    }
                }
            }
            catch (Exception ex)
            {
                tempDropOffLibraryURL = string.Empty;
                errorString = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
            }

            if (!string.IsNullOrEmpty(errorString))
            {
                throw new SoapException(errorString, SoapException.ClientFaultCode);
            }

            return tempDropOffLibraryURL;
        }

        /// <summary>
        /// Returns the folder URL that the content routing rules of the web at webURL give for the
        /// item at fileURL; an item that is not found yields an empty string without an error.
        /// </summary>
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        [System.Web.Services.WebMethod]
        public string GetFinalRoutingDestinationFolderUrl(string webURL, string fileURL)
        {
            string errorString = string.Empty;
            string tempFinalRoutingFolderURL = string.Empty;

            SPListItem tempListItem = null;
            EcmDocumentRoutingWeb ecmRouterWeb = null;
            try
            {

                using (SPSite mySite = new SPSite(webURL))
                {
                    try
                    {
                        using (SPWeb myWeb = mySite.OpenWeb())
                        {
                            try
                            {
                                tempListItem = myWeb.GetListItem(fileURL);
                                if (tempListItem != null)
                                {
                                    ecmRouterWeb = new EcmDocumentRoutingWeb(myWeb);
                                    tempFinalRoutingFolderURL = ecmRouterWeb.Router.GetFinalRoutingDestinationFolderUrl(tempListItem);
                                }
                            }
                            catch (Exception ex)
                            {
                                tempFinalRoutingFolderURL = string.Empty;
                                errorString = Constants.XPlicaServicefinalDestinationURL + ex.Message + Constants.XPlicaServiceErrorSeperator;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        tempFinalRoutingFolderURL = string.Empty;
                        errorString = Constants.XPlicaServiceTaxonomy + ex.Message + Constants.XPlicaServiceErrorSeperator;
                    }
                }
            }
            catch (Exception ex)
            {
                tempFinalRoutingFolderURL = string.Empty;
                errorString = Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator;
            }

            if (!string.IsNullOrEmpty(errorString))
            {
                throw new SoapException(errorString, SoapException.ClientFaultCode);
            }

            return tempFinalRoutingFolderURL;
        }

        /// <summary>
        /// Adds a version of the document set stored in the folder at relativeFolderUrl, major or
        /// minor according to isMajor, with the given comments. Unlike the other methods, failures
        /// are thrown as plain Exceptions: each step's message is wrapped in the step prefix and
        /// then in the web-level prefix.
        /// </summary>
        [System.Web.Services.WebMethod]
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public void CaptureDocumentSetVersion(Guid listID, string relativeFolderUrl, bool isMajor, string comments = "")
        {
            DocumentSet docSetNodeInstance = null;
            SPFolder selectedDocumentSetFolder = null;

            try
            {
                SPSite mySite = SPContext.Current.Site;
                {
                    SPWeb webInstance = SPContext.Current.Web;

                    try
                    {
                        SPList webList = webInstance.Lists[listID];
                        selectedDocumentSetFolder = webInstance.GetFolder(relativeFolderUrl);
                        // A null folder is turned into the no-document-set-folder message and then
                        // wrapped by the catch below.
                        if (selectedDocumentSetFolder == null)
                        {
                            throw new Exception(Constants.XPlicaServiceDocSetNo);
                        }
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(Constants.XPlicaServiceFetchDoc + ex.Message + Constants.XPlicaServiceErrorSeperator);
                    }
                    try
                    {
                        // GetDocumentSet gives null for a folder that is not a document set, which
                        // is reported with the no-document-set constant.
                        docSetNodeInstance = DocumentSet.GetDocumentSet(selectedDocumentSetFolder);

                        if (docSetNodeInstance == null)
                        {
                            throw new Exception(Constants.XPlicaServiceNoDoc);
                        }
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(Constants.XPlicaServiceFetchDocument + ex.Message + Constants.XPlicaServiceErrorSeperator);
                    }
                    try
                    {
                        DocumentSetVersionCollection versionCollection;

                        versionCollection = docSetNodeInstance.VersionCollection;
                        // Adding to VersionCollection records the current state of the set as a
                        // new version.
                        versionCollection.Add(isMajor, comments);
                    }
                    catch (Exception exCaptureVersion)
                    {
                        throw new Exception(Constants.XPlicaServiceTakeVersion + exCaptureVersion.Message + Constants.XPlicaServiceErrorSeperator);
                    }
                }

            }
            catch (Exception ex)
            {
                throw new Exception(Constants.XPlicaServiceWebLevel + ex.Message + Constants.XPlicaServiceErrorSeperator);
            }
        }
        #endregion

        #region Private methods

        /// <summary>
        /// Builds a ticket as GUID text from 16 random bytes of the cryptographic generator, with
        /// the ASCII bytes of a constant written at indices 2, 4, 6 and onwards, one per character.
        /// For a six-character constant, indices 2 through 12 carry the constant and the other ten
        /// bytes stay random. new Guid(byte[]) and Guid.ToByteArray use the same byte order, so
        /// ReadAndVerifyServiceTicket finds the characters at the same indices.
        /// </summary>
        private string GenerateServiceTicket()
        {
            byte[] guidBytes = new byte[16];
            Array.Clear(guidBytes, 0, 16);
            RandomNumberGenerator rand = RandomNumberGenerator.Create();
            rand.GetBytes(guidBytes);
            string tempXPlicaString = Constants.XPlicaWebD3AB68DC318211DE819400;
            byte[] xplicaStringBytes = Encoding.ASCII.GetBytes(tempXPlicaString);
            int xplicaStringIndex = 0, guidBytesIndex = 2;
            while (xplicaStringIndex < xplicaStringBytes.Length)
            {
                // Write positions advance by two: character 0 goes to index 2, character 1 to
                // index 4, and so on.
                guidBytes[guidBytesIndex] = xplicaStringBytes[xplicaStringIndex];
                xplicaStringIndex++;
                guidBytesIndex = guidBytesIndex + 2;
            }
            // Guid formatting gives the usual 36-character hyphenated text, which is returned as
            // the ticket.
            Guid newGuid = new Guid(guidBytes);
            return newGuid.ToString();
        }

        /// <summary>
        /// Decodes the header's parity through Utils.ReverseEncHash and compares it with the
        /// service parity constant; a decoding failure is raised as a client fault.
        /// </summary>
        private bool DecodeServiceParity(string encryptedParity)
        {
            string decryptedParity = "";
            try
            {
                decryptedParity = Utils.ReverseEncHash(encryptedParity);
            }
            catch (Exception ex)
            {
                decryptedParity = "";
                throw new SoapException(Constants.XPlicaServiceDecodeService + ex.Message, SoapException.ClientFaultCode);
            }

            // String.Compare here is case-sensitive and culture-aware, so the match must be exact
            // including case.
            return String.Compare(decryptedParity, Constants.XPlicaServiceHeader) == 0;
        }

        /// <summary>
        /// Reverse of GenerateServiceTicket: parses the ticket as a GUID, copies bytes 2, 4, 6, 8,
        /// 10 and 12 into a six-byte array, and compares their ASCII text with the constant. Text
        /// that is not a GUID raises a client fault instead of returning false.
        /// </summary>
        private bool ReadAndVerifyServiceTicket(string sTicket)
        {
            Guid tempGuid = Guid.Empty;
            string checkXplicaString = "";

            try
            {
                tempGuid = new Guid(sTicket);
                byte[] readTicketBytes = tempGuid.ToByteArray();
                byte[] guidHackerBytes = new byte[6];
                Array.Clear(guidHackerBytes, 0, 6);
                int readTicketIndex = 2, hackerTicketIndex = 0;
                // The loop stops once the index passes 12, so exactly six bytes are read: index 2
                // goes to slot 0, index 4 to slot 1, and so on up to index 12 in slot 5.
                while (readTicketIndex <= 12)
                {
                    guidHackerBytes[hackerTicketIndex] = readTicketBytes[readTicketIndex];
                    readTicketIndex = readTicketIndex + 2;
                    hackerTicketIndex++;
                }
                // ASCII decoding turns bytes above 127 into '?', so such bytes cannot reproduce
                // the constant's text.
                checkXplicaString = Encoding.ASCII.GetString(guidHackerBytes);
            }
            catch (Exception ex)
            {
                throw new SoapException(Constants.XPlicaServiceConvertTicket + ex.Message, SoapException.ClientFaultCode);
            }

            return String.Compare(checkXplicaString, Constants.XPlicaWebD3AB68DC318211DE819400) == 0;
        }

        /// <summary>
        /// Reads the update-type token from the request token text. After XmlConvert.DecodeName and
        /// ASCII encoding, the byte at index 2 gives a position, and the byte at that position is
        /// returned. For example, with 5 at index 2 and 6 at index 5 the result is 6, meaning
        /// UpdateSystemDates|UpdateSystemUsers. A null token, text shorter than 3 bytes, or a
        /// position past the end gives -1.
        /// </summary>
        private int ReadxPlicaTokenByte(string base64Req)
        {
            int firstByteIndex = 2, secondByteIndex = -1, firstByteValue = -1;

            try
            {
                if (base64Req != null)
                {
                    // DecodeName restores characters escaped as _xHHHH_, and Encoding.ASCII turns
                    // characters above 127 into '?' (63).
                    var reqBytes = Encoding.ASCII.GetBytes(XmlConvert.DecodeName(base64Req));
                    if (firstByteIndex < reqBytes.Length)
                    {
                        // The byte at index 2 is used as a position into the same array.
                        secondByteIndex = reqBytes[firstByteIndex];
                        if (secondByteIndex != -1 && secondByteIndex < reqBytes.Length)
                        {
                            firstByteValue = reqBytes[secondByteIndex];
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new SoapException(Constants.XPlicaServiceTokenExplain + ex.Message, SoapException.ClientFaultCode);
            }

            return firstByteValue;
        }

        /// <summary>
        /// Same decoding as DecodeServiceParity, compared with the updater parity constant.
        /// </summary>
        private bool DecodeUpdateParity(string encryptedParity)
        {
            string decryptedParity = "";
            try
            {
                decryptedParity = Utils.ReverseEncHash(encryptedParity);
            }
            catch (Exception ex)
            {
                decryptedParity = "";
                throw new SoapException(Constants.XPlicaServiceDecodeService + ex.Message, SoapException.ClientFaultCode);
            }

            return String.Compare(decryptedParity, Constants.XPlicaServiceXPlConBytes) == 0;
        }

        /// <summary>
        /// Checks the updater header in a fixed order: header present, ticket valid, token byte
        /// within the bounds, token equal to requestedUpdateType, and request parity valid. Each
        /// failure raises its own client fault, so the method returns true or throws. A missing
        /// token gives -1, which is below the lower bound of 1 that the callers pass.
        /// </summary>
        private bool OMReadAndVerifyUpdaterHeader(int requestedUpdateType, int requestTokenLowerBound, int requestTokenUpperBound)
        {
            if (this.UpdaterHeader != null)
            {
                if (this.UpdaterHeader.ServiceTicket != null && ReadAndVerifyServiceTicket(this.UpdaterHeader.ServiceTicket))
                {
                    int retVal = ReadxPlicaTokenByte(this.UpdaterHeader.RequestToken);
                    // A token outside the bounds gets the timeout fault, while one inside the
                    // bounds but different from the requested type gets the invalid-token fault.
                    if (retVal >= requestTokenLowerBound && retVal <= requestTokenUpperBound)
                    {
                        if (retVal == requestedUpdateType)
                        {
                            // Parity is checked last, so a wrong token is reported before a wrong
                            // parity.
                            if (this.UpdaterHeader.RequestParity != null && DecodeUpdateParity(this.UpdaterHeader.RequestParity))
                            {
                                return true;
                            }
                            else
                            {
                                throw new SoapException(Constants.XPlicaServiceBadParityExplain, SoapException.ClientFaultCode);
                            }
                        }
                        else
                        {
                            throw new SoapException(Constants.XPlicaServiceInvalidToken, SoapException.ClientFaultCode);
                        }
                    }
                    else
                    {
                        throw new SoapException(Constants.XPlicaServiceTimeout, SoapException.ClientFaultCode);
                    }
                }
                else
                {
                    throw new SoapException(Constants.XPlicaServiceInvalidTicket, SoapException.ClientFaultCode);
                }
            }
            else
            {
                throw new SoapException(Constants.XPlicaServiceUpdaterHeaderAbsence, SoapException.ClientFaultCode);
            }
        }

        /// <summary>
        /// Same decoding as DecodeServiceParity, compared with the fetch parity constant.
        /// </summary>
        private bool DecodeFetchParity(string encryptedParity)
        {
            string decryptedParity = "";
            try
            {
                decryptedParity = Utils.ReverseEncHash(encryptedParity);
            }
            catch (Exception ex)
            {
                decryptedParity = "";
                throw new SoapException(Constants.XPlicaServiceDecodeService + ex.Message, SoapException.ClientFaultCode);
            }

            return String.Compare(decryptedParity, Constants.XPlicaServiceXPlConBytesFetch) == 0;
        }

        /// <summary>
        /// Checks the fetcher header: it must be present, its ticket must be valid, and then its
        /// fetch parity must be valid; there is no token byte. Returns true or throws a client
        /// fault naming the failed step.
        /// </summary>
        private bool OMReadAndVerifyFetcherHeader()
        {
            if (this.FetcherHeader != null)
            {
                if (this.FetcherHeader.ServiceTicket != null && ReadAndVerifyServiceTicket(this.FetcherHeader.ServiceTicket))
                {
                    if (this.FetcherHeader.FetchRequestParity != null && DecodeFetchParity(this.FetcherHeader.FetchRequestParity))
                    {
                        return true;
                    }
                    else
                    {
                        throw new SoapException(Constants.XPlicaServiceFetchHeader, SoapException.ClientFaultCode);
                    }
                }
                else
                {
                    throw new SoapException(Constants.XPlicaServiceInvalidTicket, SoapException.ClientFaultCode);
                }
            }
            else
            {
                throw new SoapException(Constants.XPlicaServiceFetchAbsence, SoapException.ClientFaultCode);
            }
        }

        /// <summary>
        /// Parses a user id with int.TryParse and maps every failure to -1, which the callers treat
        /// as "use the calling user". "42" gives 42, while null, an empty string or "abc" give -1;
        /// "0" parses to 0 and is therefore passed on to GetByID.
        /// </summary>
        private void TryParseAndFallback(string stringvalue, out int result)
        {
            if (!int.TryParse(stringvalue, out result))
            {
                result = -1;
            }
        }
        #endregion

        #region SPPrimitive methods

        #region update primitive methods

        /// <summary>
        /// Request payload for the system metadata methods: the flag members choose which parts
        /// run, and the other members carry the values. DateTime members left at DateTime.MinValue
        /// are treated as no value and replaced by the current time.
        /// </summary>
        [Serializable]
        [XmlType(TypeName = "SPMetadataUpdateDetails", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class SPMetadataUpdateDetails
        {
            /// <summary>
            /// Must match the token byte in the updater header as an int; see
            /// OMReadAndVerifyUpdaterHeader.
            /// </summary>
            [XmlElement]
            public SPMetadataUpdateType UpdateType;

            [XmlElement]
            public SPSystemDateUpdateType SystemDateUpdateType;

            [XmlElement]
            public SPSystemUserUpdateType SystemUserUpdateType;

            /// <summary>
            /// Cast directly to SPModerationStatusType when applied.
            /// </summary>
            [XmlElement]
            public SPContentApprovalStatusType ApprovalStatusType;

            /// <summary>
            /// Interpreted through CreatedKind: converted from UTC to the web's time zone when the
            /// kind is Utc, otherwise used as sent.
            /// </summary>
            [XmlAttribute]
            public DateTime Created;

            [XmlAttribute]
            public DateTime Modified;

            /// <summary>
            /// A numeric user id as text; anything that does not parse selects the calling user.
            /// </summary>
            [XmlAttribute]
            public string CreatedBy;

            [XmlAttribute]
            public string ModifiedBy;

            [XmlAttribute]
            public DateTime DiscussionLastUpdated;

            [XmlAttribute]
            public string Comment;

            /// <summary>
            /// Chooses the folder path in UpdateSystemMetadata; the other methods do not branch on
            /// it.
            /// </summary>
            [XmlAttribute]
            public bool IsFolder;

            /// <summary>
            /// Read by AddOrUpdateListItem and UpdateListItemSystemMetadata to decide on the
            /// content-status step and the save method.
            /// </summary>
            [XmlAttribute]
            public bool SuppressVersion;

            /// <summary>
            /// Together with SuppressVersion, enables the content-status step on lists without
            /// content approval.
            /// </summary>
            [XmlAttribute]
            public bool AllowUnsafeUpdates;

            /// <summary>
            /// Turns minor versions off on the parent list during the file update in
            /// UpdateSystemMetadata; they are set back on in that method's finally block.
            /// </summary>
            [XmlAttribute]
            public bool IsFilePublishNeeded;

            /// <summary>
            /// Defaults to Utc, so a request that omits the kind has its date converted to the
            /// web's time zone.
            /// </summary>
            [XmlAttribute]
            public SPSystemDateTimeKind CreatedKind = SPSystemDateTimeKind.Utc;

            [XmlAttribute]
            public SPSystemDateTimeKind ModifiedKind = SPSystemDateTimeKind.Utc;

            [XmlAttribute]
            public SPSystemDateTimeKind DiscussionLastUpdatedKind = SPSystemDateTimeKind.Utc;

        }

        #region Enums

        /// <summary>
        /// Bit flags combined with OR. UpdateNone is 1 rather than 0, so the token range checked by
        /// OMReadAndVerifyUpdaterHeader runs from 1 to 31. XmlSerializer writes a combination as
        /// space-separated names.
        /// </summary>
        [Flags]
        [Serializable]
        [XmlType(TypeName = "SPMetadataUpdateType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum SPMetadataUpdateType
        {
            [XmlEnum(Name = "UpdateNone")]
            UpdateNone = 1,

            [XmlEnum(Name = "UpdateSystemDates")]
            UpdateSystemDates = 2,

            [XmlEnum(Name = "UpdateSystemUsers")]
            UpdateSystemUsers = 4,

            [XmlEnum(Name = "PersistSystemUsers")]
            PersistSystemUsers = 8,

            [XmlEnum(Name = "UpdateApprovalStatus")]
            UpdateApprovalStatus = 16,
        }

        /// <summary>
        /// Only Utc triggers conversion in the methods here; Unspecified, Local and ListItem values
        /// are used as sent.
        /// </summary>
        [Serializable]
        [XmlType(TypeName = "SPSystemDateTimeKind", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum SPSystemDateTimeKind
        {
            [XmlEnum(Name = "Unspecified")]
            Unspecified = 0,

            [XmlEnum(Name = "Utc")]
            Utc = 1,

            [XmlEnum(Name = "Local")]
            Local = 2,

            [XmlEnum(Name = "ListItem")]
            ListItem = 3,
        }

        /// <summary>
        /// Selects which dates are written; DiscussionLastUpdated only takes effect on discussion
        /// board lists.
        /// </summary>
        [Flags]
        [Serializable]
        [XmlType(TypeName = "SPSystemDateUpdateType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum SPSystemDateUpdateType
        {
            [XmlEnum(Name = "UpdateCreated")]
            UpdateCreated = 1,

            [XmlEnum(Name = "UpdateLastModified")]
            UpdateLastModified = 2,

            [XmlEnum(Name = "DiscussionLastUpdated")]
            DiscussionLastUpdated = 4,
        }

        /// <summary>
        /// Selects which of Created By and Modified By are written.
        /// </summary>
        [Flags]
        [Serializable]
        [XmlType(TypeName = "SPSystemUserUpdateType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum SPSystemUserUpdateType
        {
            [XmlEnum(Name = "UpdateCreatedBy")]
            UpdateCreatedBy = 1,

            [XmlEnum(Name = "UpdateLastModifiedBy")]
            UpdateLastModifiedBy = 2,
        }

        /// <summary>
        /// Values match SPModerationStatusType member for member, which the direct casts in the
        /// update methods rely on.
        /// </summary>
        [Serializable]
        [XmlType(TypeName = "SPContentApprovalStatusType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum SPContentApprovalStatusType
        {
            /// <summary>
            /// Content was approved.
            /// </summary>
            [XmlEnum(Name = "Approved")]
            Approved = 0,

            /// <summary>
            /// Content was denied by the approver. 
            /// </summary>
            [XmlEnum(Name = "Denied")]
            Denied = 1,

            /// <summary>
            /// Content is pending approval. 
            /// </summary>
            [XmlEnum(Name = "Pending")]
            Pending = 2,

            /// <summary>
            /// Content is still a draft and has not been submitted for approval. 
            /// </summary>
            [XmlEnum(Name = "Draft")]
            Draft = 3,

            /// <summary>
            /// Content is scheduled for publishing.
            /// </summary>
            [XmlEnum(Name = "Scheduled")]
            Scheduled = 4,
        }
        #endregion

        #endregion

        #region audit type methods
        /// <summary>
        /// One field of a version returned by GetVersions: the internal field name and its text
        /// value.
        /// </summary>
        [Serializable]
        [XmlType(TypeName = "StackDictionary", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class StackDictionary
        {
            [XmlElement]
            public string fieldName;
            [XmlElement]
            public string value;
        }

        /// <summary>
        /// One version in the GetVersions result: its label and the fields that have values.
        /// </summary>
        [Serializable]
        [XmlType(TypeName = "VersionStack", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class VersionStack
        {
            [XmlElement]
            public string versionID = string.Empty;

            [XmlElement]
            public List<StackDictionary> metadataTable = new List<StackDictionary>();
        }
        #endregion

        #region search integration type

        /// <summary>
        /// Result of GetLobRecordByID: the identifier field name, its raw and encoded value, and
        /// the formatted values of the specific finder view's fields.
        /// </summary>
        [Serializable]
        [XmlType(TypeName = "LobSystemDetails", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class LobSystemDetails
        {
            [XmlElement]
            public string PropertyFieldName;

            [XmlElement]
            public string PropertyFieldKey;

            [XmlElement]
            public string EncodedPropertyFieldKey;

            [XmlArray("SecondaryBdcValues")]
            [XmlArrayItem("BdcValue")]
            public List<SecondaryBdcDetails> SecondaryBdcValues = new List<SecondaryBdcDetails>();
        }

        [Serializable]
        [XmlType(TypeName = "SecondaryBdcDetails", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class SecondaryBdcDetails
        {
            [XmlElement]
            public string SecondaryBdcFieldName;

            [XmlElement]
            public string SecondaryBdcFieldValue;

            /// <summary>
            /// XmlSerializer needs this public parameterless constructor; the service itself uses
            /// the internal one.
            /// </summary>
            public SecondaryBdcDetails() { }

            internal SecondaryBdcDetails(string _dName, string _dTag)
            {
                SecondaryBdcFieldName = _dName;
                SecondaryBdcFieldValue = _dTag;
            }
        }
        #endregion

        #region audience methods
        /// <summary>
        /// Audience name and ID string returned by GetGlobalAudiences.
        /// </summary>
        [Serializable]
        [XmlType(TypeName = "SPGlobalAudience", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class SPGlobalAudience
        {
            [XmlElement]
            public string AudienceName;
            [XmlElement]
            public string AudienceID;
            /// <summary>
            /// Parameterless constructor for XmlSerializer; GetGlobalAudiences uses the internal
            /// one.
            /// </summary>
            public SPGlobalAudience() { }
            internal SPGlobalAudience(string strName, string strID)
            {
                AudienceName = strName;
                AudienceID = strID;
            }
        }
        #endregion

        #region alert creation

        /// <summary>
        /// Transport form of an SPAlert used by GetAlerts and CreateAlerts; enum-typed alert
        /// settings are carried as ints and cast back when alerts are created.
        /// </summary>
        [Serializable]
        [XmlType(TypeName = "AlertDetail", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public class AlertDetail
        {
            //Read additional remarks attribute in msdn SPAlert table for primer and ItemID, ListName could be empty or null
            [XmlAttribute]
            public string Title;

            /// <summary>
            /// Defaults to Skip, so a detail without a Conflict value leaves an existing matching
            /// alert alone.
            /// </summary>
            [XmlAttribute]
            public ConflictType Conflict = ConflictType.Skip;

            [XmlAttribute]
            public string UserName;

            [XmlAttribute]
            public string ListName;

            [XmlAttribute]
            public int ItemID;

            [XmlAttribute]
            public string MatchID;

            [XmlAttribute]
            public string AlertTemplate;

            /// <summary>
            /// Text that CreateAlerts parses with the server's current culture, used only when
            /// AlertFrequency is above 0.
            /// </summary>
            [XmlAttribute]
            public string AlertTime;

            [XmlAttribute]
            public string DynamicRecipients;

            [XmlAttribute]
            public int AlertFrequency;

            [XmlAttribute]
            public int AlertType;

            [XmlAttribute]
            public int AlertStatus;

            [XmlAttribute]
            public int EventType;

            [XmlAttribute]
            public int DeliveryChannel;

            [XmlAttribute]
            public bool AlwaysNotify;

            [XmlAttribute]
            public string Filter;
        }

        /// <summary>
        /// How CreateAlerts treats an existing alert with the same user, title and type: Skip
        /// leaves it, Merge adds a new one beside it, and Replace deletes it first.
        /// </summary>
        [Serializable]
        [XmlType(TypeName = "ConflictType", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
        public enum ConflictType
        {
            Skip = 1,
            Merge = 2,
            Replace = 3,
        }

        #endregion

        /// <summary>
        /// Term returned by GetTermsByLabel and AddTerms; TermWssID holds the site's id as text, or
        /// "-1" when the site has none.
        /// </summary>
        public class TermDetails
        {
            public string TermGUID;
            public string TermLabel;
            public string TermPath;
            public string TermWssID;

            public TermDetails()
            {
            }

            public TermDetails(string termGuid, string termLabel, string termPath, string termWssID)
            {
                TermGUID = termGuid;
                TermLabel = termLabel;
                TermPath = termPath;
                TermWssID = termWssID;
            }
        }

        /// <summary>
        /// One term set with its group and term store, as returned by GetTermSetInformation.
        /// </summary>
        public class TermSetDetails
        {
            public string TermSetName;
            public string TermSetGUID;
            public string ParentGroupName;
            public string ParentGroupGUID;
            public string ParentTermStoreName;
            public string ParentTermStoreGUID;

            public TermSetDetails()
            {
            }

            public TermSetDetails(string termSetName, string termSetGUID, string groupName, string groupGUID, string termstoreName, string termstoreGUID)
            {
                TermSetName = termSetName;
                TermSetGUID = termSetGUID;
                ParentGroupName = groupName;
                ParentGroupGUID = groupGUID;
                ParentTermStoreName = termstoreName;
                ParentTermStoreGUID = termstoreGUID;
            }
        }

        /// <summary>
        /// One external content type as returned by GetExternalContentTypeInformation;
        /// SecondaryFields holds the finder view's field names.
        /// </summary>
        public class ExternalContentTypeDetails
        {
            public string EntityName;
            public string EntityNameSpace;
            public string SystemInstance;
            public List<string> SecondaryFields;

            public ExternalContentTypeDetails()
            {
            }

            public ExternalContentTypeDetails(string entityName, string entityNameSpace, string systemInstance, List<string> secondaryFields)
            {
                EntityName = entityName;
                EntityNameSpace = entityNameSpace;
                SystemInstance = systemInstance;
                SecondaryFields = secondaryFields;
            }
        }
        #endregion
    }
}
