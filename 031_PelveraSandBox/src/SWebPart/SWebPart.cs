/*
 * Reads the raw request body as UTF-8 text, splits it on '&' into positional fields and picks an
 * action from the field count. Two fields activate a feature on a web, three activate one on the
 * site collection, and six create a list item with a chosen ID. Any other count updates created
 * and modified dates, author, editor and approval status of a file, folder or list item, through
 * UpdateSystemMetadata or UpdateListItemSystemMetadata. Those calls get an SPMetadataUpdateDetails
 * filled from the fields. Error messages collect in a status label, and when there is text and a
 * web was opened, they are stored as an item in a hidden list created on first use.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Text;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Microsoft.SharePoint;


namespace Pelvera.SandBox.SWebPart
{
    /// <summary>
    /// Passing false keeps the class out of designer toolboxes; it is used only as a web part.
    /// </summary>
    [ToolboxItemAttribute(false)]
    public class SWebPart : WebPart
    {
        /// <summary>
        /// All processing happens while the control tree is built, so every request that renders
        /// this part runs the body parsing and any SharePoint changes the body asks for.
        /// </summary>
        protected override void CreateChildControls()
        {
            // The base call comes first; the status label is then added to the child controls the
            // base builds.
            base.CreateChildControls();

            // The label also collects error text from both catch blocks, and at the end its text
            // decides whether anything is logged.
            Label lblStatus = new Label();
            lblStatus.ID = "Status";
            // With view state off on the label and on the web part itself, the status text holds
            // only what this request wrote, not text left over from a postback.
            lblStatus.EnableViewState = false;
            Controls.Add(lblStatus);
            this.EnableViewState = false;
            // Declared outside the try so the logging step after it can reach the web that the
            // chosen branch opened; it stays null if no branch got as far as opening a web.
            SPWeb sPWeb = null;
            try
            {
                // strStatus is declared but never assigned anything else in this method.
                String strContens = String.Empty;
                String strSiteUrl = String.Empty;
                String strStatus = String.Empty;
                // The whole body is read as one string; nothing URL-decodes it, so each field is
                // used exactly as it arrives between the ampersands.
                using (Stream stream = this.Page.Request.InputStream)
                {
                    using (StreamReader streamReader = new StreamReader(stream, System.Text.Encoding.UTF8))
                    {
                        strContens = streamReader.ReadToEnd();
                    }                
                }
                
                // ReadToEnd returns an empty string rather than null for an empty body, so the
                // branch below always runs.
                String CustomRequests = strContens;
                if (CustomRequests != null)
                {

                    // Field positions carry the meaning, and nothing escapes '&', so a field that
                    // holds an ampersand shifts every later field by one. An empty body still
                    // splits into one empty field, and that lands in the last branch.
                    String[] customRequests = CustomRequests.Split('&');                    
                    // Filled only by the metadata branch. The other branches create it and ignore
                    // it.
                    SPMetadataUpdateDetails metadataDetails = new SPMetadataUpdateDetails();
                    // Chooses between the two update methods. It stays false unless field 14 is
                    // present and non-empty.
                    bool sendList = false;

                    #region "Activating and Deactivating Features at End System"
                    // Two fields: the site URL, then a feature GUID that is activated at web
                    // scope. A GUID that fails to parse throws FormatException, which the outer
                    // catch records with the "- 2." prefix.
                    if (customRequests.Length == 2)
                    {
                        // The first field is always the URL passed to the SPSite constructor, in
                        // every branch.
                        strSiteUrl = customRequests[0];
                        using (SPSite _site = new SPSite(strSiteUrl))
                            using (sPWeb = _site.OpenWeb())
                            {
                                String szFeatureId = customRequests[1];
                                sPWeb.Features.Add(new Guid(szFeatureId));
                            }
                    }
                    else if (customRequests.Length == 3)
                    {
                        // Three fields: the same URL and GUID, and the third field is never read.
                        // The feature is activated at site-collection scope.
                        strSiteUrl = customRequests[0];
                        using (SPSite _site = new SPSite(strSiteUrl))
                        {
                            // The web is opened outside a using block, only so that sPWeb is set
                            // for the error-logging step at the end.
                            sPWeb = _site.OpenWeb();
                            String szFeatureId = customRequests[1];
                            try
                            {
                                // Any failure to activate is discarded by the empty catch, so a
                                // bad GUID or an activation error leaves no status text and
                                // nothing is logged.
                                _site.Features.Add(new Guid(szFeatureId));
                            }
                            catch (Exception) { }
                           
                        }
                    }
                    #endregion

                    #region "To Create a list items"
                    else if (customRequests.Length == 6)
                    {
                        // Six fields: site URL, list URL for GetList, item title, numeric item ID,
                        // folder URL, and item type, where "0" means folder and anything else
                        // means file.
                        strSiteUrl = customRequests[0];
                        using (SPSite _site = new SPSite(strSiteUrl))
                        using (sPWeb = _site.OpenWeb())
                        {
                            String strListName = customRequests[1];
                            String strItemTitle = customRequests[2];
                            // A non-numeric ID throws here, before the list is looked up, and the
                            // outer catch records it.
                            int iID = int.Parse(customRequests[3]);
                            String strFolderURL = customRequests[4];
                            String strItemType = customRequests[5];
                            SPList list = sPWeb.GetList(strListName);
                            CreateListItem(sPWeb, list, iID, strItemTitle, strFolderURL, strItemType);
                        }
                    } 
                    #endregion

                    else if (customRequests.Length > 0)
                    {
                        // Metadata layout: 0 site URL, 1 item URL, 2 author user ID, 3 editor user
                        // ID, 4 created-is-UTC flag, 5 created date, 6 modified-is-UTC flag, 7
                        // modified date, 8 approval status number, 9 approval comment, 10
                        // discussion-is-UTC flag, 11 discussion date, 12 folder flag, 13 publish
                        // flag, 14 list-item-path flag. For every flag only emptiness counts.
                        strSiteUrl = customRequests[0];
                        using (SPSite _site = new SPSite(strSiteUrl))
                        using (SPWeb web = _site.OpenWeb())
                        {
                            String strItemURL = String.Empty;
                            // A one-field body throws IndexOutOfRangeException here, before sPWeb
                            // is assigned. The outer catch records it, but with no web there is
                            // nothing to log it to.
                            strItemURL = customRequests[1];                            
                            // Assigned so the logging step after the try can write to this web if
                            // anything fails.
                            sPWeb = web;

                            #region "To Get Region Settings&Time Zone Details & Fill up metadataDetails"
                           
                            // The web's time zone converts incoming dates when a date field is
                            // marked local, further down.
                            SPRegionalSettings settings = web.RegionalSettings;
                            SPTimeZone timeZone = settings.TimeZone;                            
                            // The fields are read in order. If the body has fewer than fifteen
                            // fields, the first missing index throws, the catch below records it,
                            // and the details filled so far still go to the update call.
                            try
                            {                                
                                #region "Field[2, 3, 4, 5, 6, 7, 8, 9, 10, 11,12, 13,14]"
                                // An empty field leaves the author unchanged. Any other text is
                                // stored and later parsed as an integer user ID by GetUserID.
                                if (String.IsNullOrEmpty(customRequests[2]))
                                {
                                    metadataDetails.doesUpdateAuthor = false;
                                }
                                else
                                {
                                    metadataDetails.doesUpdateAuthor = true;
                                    metadataDetails.CreatedBy = customRequests[2];
                                }

                                if (String.IsNullOrEmpty(customRequests[3]))
                                {
                                    metadataDetails.doesUpdateEditor = false;
                                }
                                else
                                {
                                    metadataDetails.doesUpdateEditor = true;
                                    metadataDetails.ModifiedBy = customRequests[3];
                                }

                                // Field 4 has to be read before field 5, because the kind set here
                                // decides whether the created date is converted. Empty means local
                                // and non-empty means UTC.
                                if (String.IsNullOrEmpty(customRequests[4]))
                                {
                                    metadataDetails.CreatedKind = SPSystemDateTimeKind.local;
                                }
                                else
                                {
                                    metadataDetails.CreatedKind = SPSystemDateTimeKind.Utc;
                                }

                                if (string.IsNullOrEmpty(customRequests[5]))
                                {
                                    metadataDetails.doesUpdateCreated = false;
                                }
                                else
                                {
                                    metadataDetails.doesUpdateCreated = true;
                                    // DateTime.Parse uses the server's current culture, so the
                                    // same text can give different dates under different cultures,
                                    // and text that does not parse throws into the catch below.
                                    metadataDetails.Created = DateTime.Parse(customRequests[5]);
                                    // For local kind, the parsed value is treated as UTC and
                                    // converted to the web's local time. A value equal to
                                    // DateTime.MinValue, such as "0001-01-01", becomes
                                    // DateTime.Now instead. With UTC kind, the parsed value is
                                    // kept as it is.
                                    if (metadataDetails.CreatedKind == SPSystemDateTimeKind.local)
                                        metadataDetails.Created = metadataDetails.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : timeZone.UTCToLocalTime(metadataDetails.Created);
                                }

                                // Same pairing as the created date: this kind decides whether
                                // field 7 is converted.
                                if (string.IsNullOrEmpty(customRequests[6]))
                                {
                                    metadataDetails.ModifiedKind = SPSystemDateTimeKind.local;
                                }
                                else
                                {
                                    metadataDetails.ModifiedKind = SPSystemDateTimeKind.Utc;
                                }

                                if (string.IsNullOrEmpty(customRequests[7]))
                                {
                                    metadataDetails.doesUpdateModified = false;
                                }
                                else
                                {
                                    metadataDetails.doesUpdateModified = true;
                                    metadataDetails.Modified = DateTime.Parse(customRequests[7]);
                                    // Same conversion as the created date: MinValue becomes the
                                    // current time, and any other value goes from UTC to the web's
                                    // local time.
                                    if (metadataDetails.ModifiedKind == SPSystemDateTimeKind.local)
                                        metadataDetails.Modified = metadataDetails.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : timeZone.UTCToLocalTime(metadataDetails.Modified);
                                }
                               
                                if (string.IsNullOrEmpty(customRequests[8]))
                                {
                                    metadataDetails.doesUpdateStatus = false;
                                }
                                else
                                {
                                    metadataDetails.doesUpdateStatus = true;
                                    // The number is cast straight to the enum and its range is not
                                    // checked. Later it is cast again to SPModerationStatusType by
                                    // number, so the two enums have to share values.
                                    metadataDetails.ApprovalStatusType = (SPContentApprovalStatusType)int.Parse(customRequests[8]);
                                }

                                if (string.IsNullOrEmpty(customRequests[9]))
                                {
                                    // An empty field gives an empty comment, never null, so the
                                    // moderation comment writes below always receive a string.
                                    metadataDetails.Comment = "";
                                }
                                else
                                {
                                    metadataDetails.Comment = customRequests[9];
                                }

                                if (string.IsNullOrEmpty(customRequests[10]))
                                {
                                    metadataDetails.DiscussionLastUpdatedKind = SPSystemDateTimeKind.local;
                                }
                                else
                                {
                                    // DiscussionLastUpdatedKind is set here, but the shown code
                                    // never uses it to convert the discussion date.
                                    metadataDetails.DiscussionLastUpdatedKind = SPSystemDateTimeKind.Utc;
                                }

                                if (string.IsNullOrEmpty(customRequests[11]))
                                {
                                    metadataDetails.doesUpdateDiscussion = false;
                                }
                                else
                                {
                                    metadataDetails.doesUpdateDiscussion = true;
                                    // Parsed and stored without any time-zone conversion, whatever
                                    // field 10 holds.
                                    metadataDetails.DiscussionLastUpdated = DateTime.Parse(customRequests[11]);
                                }

                                // Any non-empty text counts as true, so "0" or "false" in field 12
                                // still marks the item as a folder. Field 13 works the same way.
                                if (string.IsNullOrEmpty(customRequests[12]))
                                {
                                    metadataDetails.IsFolder = false;
                                }
                                else
                                {
                                    metadataDetails.IsFolder = true;
                                }

                                if (string.IsNullOrEmpty(customRequests[13]))
                                {
                                    metadataDetails.IsPublishNeeded = false;
                                }
                                else
                                {
                                    metadataDetails.IsPublishNeeded = true;
                                }
                                
                                // A non-empty field 14 sends the work to
                                // UpdateListItemSystemMetadata, which finds the target with
                                // GetListItem. Otherwise UpdateSystemMetadata finds it as a file
                                // or folder.
                                if (string.IsNullOrEmpty(customRequests[14]))
                                {
                                    sendList= false;
                                }
                                else
                                {
                                    sendList = true;
                                }
                                #endregion
                            }
                            catch (Exception exp)
                            {
                                // Parse errors get the "1." prefix and do not stop processing, so
                                // the update below still runs with partly filled details.
                                lblStatus.Text = "1. " + exp.Message;
                            }
                            #endregion

                            // Runs after the catch, so a parse failure in the fields still leads
                            // to an update attempt.
                            if (sendList)
                            {
                                UpdateListItemSystemMetadata(strItemURL, metadataDetails, sPWeb);
                            
                            }
                            else
                            {
                                UpdateSystemMetadata(strItemURL, metadataDetails, sPWeb);
                            } 
                        }
                    }
                }

            }
            catch (Exception exp)
            {
                // Appends rather than replaces, so a parse error and a later failure both survive,
                // giving text like "1. <first message>- 2. <second message>".
                lblStatus.Text += "- 2. " + exp.Message;
            }

            // Logging needs both error text and a web. An exception thrown before any web was
            // assigned leaves the text only on the label.
            if (!string.IsNullOrEmpty(lblStatus.Text) && sPWeb != null)
            {
                SPList ErrorLog = null;
                try
                {
                    // The root web has "/" as its server-relative URL, and appending "/Lists/..."
                    // to it would give "//Lists/...". The root is therefore given its own path.
                    ErrorLog = string.Equals(sPWeb.ServerRelativeUrl, "/", StringComparison.InvariantCultureIgnoreCase) ? sPWeb.GetList("/Lists/XPlicaSolution") : sPWeb.GetList(sPWeb.ServerRelativeUrl + "/Lists/XPlicaSolution");
                }
                catch (FileNotFoundException) { }
                if (ErrorLog == null)
                {
                    // Created as a generic list and then hidden, so it holds error entries without
                    // showing up among the site's visible lists.
                    Guid temp = sPWeb.Lists.Add("XPlicaSolution", "List to maintain errors during update operation", SPListTemplateType.GenericList);
                    ErrorLog = sPWeb.Lists[temp];
                    ErrorLog.Hidden = true;
                    ErrorLog.Update();
                }
                SPListItem item = ErrorLog.AddItem();
                // The whole accumulated status text goes into Title, so each failing request adds
                // one item.
                item["Title"] = lblStatus.Text;
                item.Update();
            }
        }

        /// <summary>
        /// Updates the system metadata.
        /// </summary>
        /// <param name="itemUrl">The item URL which is the Files /Folder URL</param>
        /// <param name="details">The details for updating the metadata</param>
        /// <param name="web">The SharePoint Web contating the item</param>
        public void UpdateSystemMetadata(string itemUrl, SPMetadataUpdateDetails details, SPWeb web)
        {
            // File, folder and item are declared up front because the finally block at the end
            // reads item to undo the moderation change.
            SPFile webFile = null;
            SPFolder webFolder = null;
            SPListItem item = null;
            // Records whether this call turned content approval on, so that the finally block
            // turns it off again only in that case.
            Boolean ModerationON = false;
            if (web != null)
            {

                // Folders are handled entirely inside this block, which ends with a return, so the
                // code after it only deals with files.
                if (details.IsFolder)
                {
                    // Both users start as the current user, so when a user field is not requested,
                    // or its lookup fails, the current user is what gets written.
                    SPUser createdByUser = web.CurrentUser;
                    SPUser modifiedByUser = web.CurrentUser;
                    DateTime createdDate = DateTime.Now;
                    DateTime modifiedDate = DateTime.Now;
                    int createdUserID = -1;
                    int modifiedUserID = -1;
                    bool update = false;
                    // If the folder has no list item, item stays null, and the first field write
                    // below throws into the catch that rethrows.
                    webFolder = web.GetFolder(itemUrl);
                    if (webFolder != null)
                        item = webFolder.Item;

                    #region "Update Created & Modified"
                    try
                    {
                        if (details.doesUpdateCreated)
                        {
                            // The chosen dates are kept in locals because the approval code below
                            // writes them again after its own save.
                            createdDate = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                            item["Created"] = createdDate;
                            update = true;
                        }
                        if (details.doesUpdateModified)
                        {
                            modifiedDate = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                            item["Modified"] = modifiedDate;
                            update = true;
                        }
                    }
                    catch (Exception exp)
                    {
                        // Only the message goes on, with "1" appended, so the caller sees neither
                        // the original exception type nor where it was thrown.
                        throw new Exception(exp.Message+"1");
                    }
                    #endregion

                    #region "Created By & Modified By"
                    if (details.doesUpdateAuthor || details.doesUpdateEditor)
                    {
                        try
                        {
                            #region "doesUpdateAuthor"
                            // Lookup order: parse CreatedBy as an integer ID, then fetch that user
                            // from AllUsers. A parse error or an unknown ID falls back to the
                            // current user in the catch. The finally always writes Author, so a
                            // requested author change always writes some user.
                            if (details.doesUpdateAuthor)
                            {
                                try
                                {
                                    if (details.doesUpdateAuthor)
                                    {
                                        if (details.CreatedBy != null)
                                            GetUserID(details.CreatedBy, out createdUserID);
                                        // createdUserID stays -1 when CreatedBy is null, and then
                                        // the current user is used.
                                        if (createdUserID != -1)
                                            createdByUser = web.AllUsers.GetByID((createdUserID));
                                        else
                                            createdByUser = web.CurrentUser;

                                    }
                                    else
                                        createdByUser = web.CurrentUser;
                                }
                                catch (Exception)
                                {
                                    createdByUser = web.CurrentUser;
                                }
                                finally
                                {
                                    item["Author"] = createdByUser;
                                    update = true;
                                }
                            }
                            #endregion
                            #region "doesUpdateEditor"
                            // Works like the author block: a non-numeric ModifiedBy such as "abc"
                            // throws FormatException, the catch picks the current user, and the
                            // finally writes that user as Editor.
                            if (details.doesUpdateEditor)
                            {
                                try
                                {
                                    if (details.doesUpdateEditor)
                                    {
                                        if (details.ModifiedBy != null)
                                            GetUserID(details.ModifiedBy, out modifiedUserID);
                                        if (modifiedUserID != -1)
                                            modifiedByUser = web.AllUsers.GetByID(modifiedUserID);
                                        else
                                            modifiedByUser = web.CurrentUser;

                                    }
                                    else
                                        modifiedByUser = web.CurrentUser;
                                }
                                catch (Exception)
                                {
                                    modifiedByUser = web.CurrentUser;
                                }
                                finally
                                {
                                    item["Editor"] = modifiedByUser;
                                    update = true;
                                }
                            }
                            #endregion
                        }
                        catch (Exception) { }
                    }
                    #endregion
                    #region "Save Details"
                    // UpdateOverwriteVersion saves the changed fields into the current version
                    // instead of adding a new one.
                    if (update)
                    {
                        item.UpdateOverwriteVersion();
                    }
                    #endregion
                    #region "Approval Status" for Folders                 
                    // For folders, Pending and Scheduled only set the moderation comment and
                    // status. They save with SystemUpdate when fields were already written above,
                    // and with Update when nothing was.
                    if (details.doesUpdateStatus)
                    {
                        switch (details.ApprovalStatusType)
                        {
                            case SPContentApprovalStatusType.Pending:
                            case SPContentApprovalStatusType.Scheduled:
                                {
                                    if (item.ModerationInformation != null)
                                    {
                                        item.ModerationInformation.Comment = details.Comment;
                                        item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                        if (update)
                                            item.SystemUpdate();
                                        else
                                            item.Update();
                                    }
                                } break;
                            // Any other status, such as Approved or Denied, is saved first with
                            // Update. Update stamps Modified and Editor with the current time and
                            // user, so the chosen dates and users are written again and saved with
                            // SystemUpdate, which keeps them.
                            default:
                                {
                                    if (item.ModerationInformation != null)
                                    {
                                        item.ModerationInformation.Comment = details.Comment;
                                        item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                        item.Update();
                                    }
                                    // Reset so that the second save below happens only if
                                    // something is rewritten after Update.
                                    update = false;
                                    if (details.doesUpdateCreated || details.doesUpdateModified)
                                    {
                                        if (details.doesUpdateCreated)
                                        {
                                            item["Created"] = createdDate;
                                            update = true;
                                        }
                                        if (details.doesUpdateModified)
                                        {
                                            item["Modified"] = modifiedDate;
                                            update = true;
                                        }
                                    }
                                    if (details.doesUpdateAuthor || details.doesUpdateEditor)
                                    {
                                        try
                                        {
                                            // Writes both users even when only one was requested.
                                            // The one not requested keeps the current user it
                                            // started with.
                                            item["Author"] = createdByUser;
                                            item["Editor"] = modifiedByUser;
                                            update = true;
                                        }
                                        catch (Exception) { }
                                    }

                                    if (update)
                                    {

                                        // The comment is set again just before the final
                                        // SystemUpdate, so it is part of that last save.
                                        if (details.doesUpdateStatus && item.ModerationInformation != null)
                                            item.ModerationInformation.Comment = details.Comment;

                                        item.SystemUpdate();
                                    }
                                } break;
                        }
                    }
                    #endregion

                    // Folder work ends here, and nothing below this line runs for a folder.
                    return;
                }

                if (details.doesUpdateEditor || details.doesUpdateAuthor)
                {
                    if (details.IsFolder)
                    {
                        SPUser createdByUser = web.CurrentUser;
                        SPUser modifiedByUser = web.CurrentUser;
                        int createdUserID = -1;
                        int modifiedUserID = -1;

                        try
                        {
                            if (details.doesUpdateAuthor)
                            {
                                if (details.CreatedBy != null)
                                    GetUserID(details.CreatedBy, out createdUserID);
                                if (createdUserID != -1)
                                    createdByUser = web.AllUsers.GetByID(createdUserID);
                            }
                            if (details.doesUpdateEditor)
                            {
                                if (details.ModifiedBy != null)
                                    GetUserID(details.ModifiedBy, out modifiedUserID);
                                if (modifiedUserID != -1)
                                    modifiedByUser = web.AllUsers.GetByID(modifiedUserID);
                            }
                            web.Files.Add(itemUrl, new byte[] { }, createdByUser, modifiedByUser, DateTime.Now.ToUniversalTime(), DateTime.Now.ToUniversalTime());

                        }
                        catch (Exception) { }

                        return;
                    }
                }


                // File path: from here on IsFolder is false, because a folder always returned
                // above.
                try
                {
                    if (details.IsFolder)
                    {
                        webFolder = web.GetFolder(itemUrl);
                        if (webFolder != null)
                            item = webFolder.Item;
                    }
                    else
                    {
                        // If GetFile has no list item, item is null and reading ParentList throws.
                        // The catch below turns that into a plain exception carrying only the
                        // message.
                        webFile = web.GetFile(itemUrl);
                        if (webFile != null)
                            item = webFile.Item;
                        SPList list = item.ParentList;
                        // Publishing switches on content approval for the list when it is off and
                        // then forces the status to Approved. The change is written into details,
                        // so the caller's object is changed too.
                        if (details.IsPublishNeeded)
                        {
                            
                            if (!list.EnableModeration) 
                            {
                                list.EnableModeration = true;
                                list.Update();
                                ModerationON = true;
                            }
                            details.doesUpdateStatus = true;
                            details.ApprovalStatusType = SPContentApprovalStatusType.Approved;
                            
                        }
                    }

                    if (item != null)
                    {
                        #region "Approval Status" for files
                        // A status change that comes together with a date change is handled
                        // entirely inside this block, which returns. The branches after it
                        // therefore never see both at once.
                        if (details.doesUpdateStatus)
                        {
                            if (details.doesUpdateCreated || details.doesUpdateModified)
                            {
                                if (!details.IsFolder)
                                {
                                    int createdUserID = -1;
                                    int modifiedUserID = -1;
                                    SPUser createdByUser = web.CurrentUser;
                                    SPUser modifiedByUser = web.CurrentUser;

                                    if (details.doesUpdateAuthor)
                                    {
                                        if (details.CreatedBy != null)
                                            GetUserID(details.CreatedBy, out createdUserID);
                                        if (createdUserID != -1)
                                            createdByUser = web.AllUsers.GetByID(createdUserID);

                                        // Requesting an author also sets modifiedUserID to the
                                        // current user's ID, so Editor becomes the current user
                                        // unless field 3 later replaces that ID.
                                        modifiedUserID = modifiedByUser.ID;
                                    }

                                    if (details.doesUpdateEditor)
                                    {
                                        if (details.ModifiedBy != null)
                                            GetUserID(details.ModifiedBy, out modifiedUserID);
                                        if (modifiedUserID != -1)
                                            modifiedByUser = web.AllUsers.GetByID(modifiedUserID);
                                    }

                                    // Pending, Draft and Scheduled write dates and users, save
                                    // over the current version, then set the moderation status and
                                    // save again with SystemUpdate, which keeps those values in
                                    // place.
                                    switch (details.ApprovalStatusType)
                                    {
                                        case SPContentApprovalStatusType.Pending:
                                        case SPContentApprovalStatusType.Draft:
                                        case SPContentApprovalStatusType.Scheduled:
                                            {
                                                if (details.doesUpdateCreated)
                                                    item["Created"] = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                                                if (details.doesUpdateModified)
                                                    item["Modified"] = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                                                if (createdUserID != -1)
                                                    item["Author"] = createdByUser;
                                                if (modifiedUserID != -1)
                                                    item["Editor"] = modifiedByUser;
                                                item.UpdateOverwriteVersion();
                                                if (item.ModerationInformation != null)
                                                {
                                                    item.ModerationInformation.Comment = details.Comment;
                                                    item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                    item.SystemUpdate();
                                                }
                                            } break;
                                        // Other statuses save the chosen fields first. The status
                                        // is changed with Update only when it differs, because
                                        // Update restamps Modified and Editor, and the dates and
                                        // editor are then written again and kept with
                                        // SystemUpdate.
                                        default:
                                            {
                                                bool update = false;
                                                if (details.doesUpdateCreated)
                                                {
                                                    update = true;
                                                    item["Created"] = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                                                }
                                                if (details.doesUpdateModified)
                                                {
                                                    update = true;
                                                    item["Modified"] = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                                                }
                                                if (createdUserID != -1)
                                                {
                                                    update = true;
                                                    item["Author"] = createdByUser;
                                                }
                                                if (modifiedUserID != -1)
                                                {
                                                    update = true;
                                                    item["Editor"] = modifiedByUser;
                                                }
                                                if (update)
                                                    item.UpdateOverwriteVersion();
                                                if (item.ModerationInformation != null)
                                                {
                                                    if (item.ModerationInformation.Status != (SPModerationStatusType)details.ApprovalStatusType)
                                                    {
                                                        item.ModerationInformation.Comment = details.Comment;
                                                        item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                        item.Update();
                                                    }

                                                    // Author is not written again in this pass, only the
                                                    // dates and Editor.
                                                    if (details.doesUpdateCreated)
                                                        item["Created"] = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                                                    if (details.doesUpdateModified)
                                                        item["Modified"] = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                                                    if (modifiedUserID != -1)
                                                        item["Editor"] = modifiedByUser;

                                                    if (item.ModerationInformation != null)
                                                        item.ModerationInformation.Comment = details.Comment;

                                                    item.SystemUpdate();
                                                }
                                            } break;
                                    }
                                    // Returns so that the status-only and date-only branches below
                                    // do not apply a second set of writes.
                                    return;
                                }
                            }
                        }
                        // Reached with a status change only when neither date is being updated.
                        if (details.doesUpdateStatus)
                        {
                            int createdUserID = -1;
                            int modifiedUserID = -1;
                            SPUser createdByUser = web.CurrentUser;
                            SPUser modifiedByUser = web.CurrentUser;

                            if (details.doesUpdateAuthor)
                            {
                                if (details.CreatedBy != null)
                                    GetUserID(details.CreatedBy, out createdUserID);
                                if (createdUserID != -1)
                                    createdByUser = web.AllUsers.GetByID(createdUserID);

                                // As in the branch above, requesting an author makes the current
                                // user the editor unless field 3 gives another ID.
                                modifiedUserID = modifiedByUser.ID;
                            }

                            if (details.doesUpdateEditor && details.ModifiedBy != null)
                                GetUserID(details.ModifiedBy, out modifiedUserID);

                            // If neither user field was requested, modifiedUserID stays -1 and
                            // only the moderation comment and status change, through the else
                            // branch below.
                            if (modifiedUserID != -1)
                            {
                                modifiedByUser = web.AllUsers.GetByID(modifiedUserID);

                                // Pending and Scheduled set users, save over the current version,
                                // then set the status and keep it with SystemUpdate.
                                switch (details.ApprovalStatusType)
                                {
                                    case SPContentApprovalStatusType.Pending:
                                    case SPContentApprovalStatusType.Scheduled:
                                        {
                                            if (createdUserID != -1)
                                                item["Author"] = createdByUser;
                                            item["Editor"] = modifiedByUser;
                                            item.UpdateOverwriteVersion();
                                            if (item.ModerationInformation != null)
                                            {
                                                item.ModerationInformation.Comment = details.Comment;
                                                item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                item.SystemUpdate();
                                            }
                                        } break;
                                    default:
                                        {
                                            if (createdUserID != -1)
                                                item["Author"] = createdByUser;
                                            item["Editor"] = modifiedByUser;
                                            item.UpdateOverwriteVersion();
                                            // The status is changed through Update only when it
                                            // differs. Editor is then written again, because
                                            // Update restamps it, and everything is kept with
                                            // SystemUpdate.
                                            if (item.ModerationInformation != null && item.ModerationInformation.Status != (SPModerationStatusType)details.ApprovalStatusType)
                                            {
                                                item.ModerationInformation.Comment = details.Comment;
                                                item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                item.Update();
                                            }
                                            item["Editor"] = modifiedByUser;

                                            if (item.ModerationInformation != null)
                                                item.ModerationInformation.Comment = details.Comment;

                                            item.SystemUpdate();

                                        } break;
                                }
                            }
                            else if (item.ModerationInformation != null)
                            {
                                item.ModerationInformation.Comment = details.Comment;
                                item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                // Update here also stamps Modified and Editor with the current
                                // time and user, since no user values were requested to keep.
                                item.Update();
                            }
                        }
                        else if (details.doesUpdateCreated || details.doesUpdateModified)
                        {
                            int createdUserID = -1;
                            int modifiedUserID = -1;
                            SPUser createdByUser = web.CurrentUser;
                            SPUser modifiedByUser = web.CurrentUser;

                            if (details.doesUpdateAuthor)
                            {
                                if (details.CreatedBy != null)
                                    GetUserID(details.CreatedBy, out createdUserID);
                                if (createdUserID != -1)
                                    createdByUser = web.AllUsers.GetByID(createdUserID);

                                modifiedUserID = modifiedByUser.ID;
                            }

                            if (createdUserID != -1)
                            {
                                // With a found author, Editor is first set to the current user and
                                // then replaced below if field 3 gives a valid ID.
                                item["Author"] = createdByUser;
                                item["Editor"] = modifiedByUser;
                            }
                            // The editor ID is parsed here, but the user is fetched only after the
                            // dates are written.
                            if (details.doesUpdateEditor && details.ModifiedBy != null)
                                GetUserID(details.ModifiedBy, out modifiedUserID);

                            if (details.doesUpdateCreated)
                                item["Created"] = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                            if (details.doesUpdateModified)
                                item["Modified"] = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                            // Example: CreatedBy "12" and ModifiedBy "15" first write Author 12
                            // and Editor as the current user, then Editor 15 replaces that here.
                            if (modifiedUserID != -1)
                            {
                                modifiedByUser = web.AllUsers.GetByID(modifiedUserID);
                                item["Editor"] = modifiedByUser;
                            }
                            item.UpdateOverwriteVersion();
                        }
                        else if (details.doesUpdateEditor || details.doesUpdateAuthor)
                        {
                            int createdUserID = -1;
                            int modifiedUserID = -1;
                            SPUser createdByUser = web.CurrentUser;
                            SPUser modifiedByUser = web.CurrentUser;

                            if (details.doesUpdateAuthor)
                            {
                                if (details.CreatedBy != null)
                                    GetUserID(details.CreatedBy, out createdUserID);
                                if (createdUserID != -1)
                                    createdByUser = web.AllUsers.GetByID(createdUserID);

                                modifiedUserID = modifiedByUser.ID;
                            }

                            if (createdUserID != -1)
                            {
                                item["Author"] = createdByUser;
                                item["Editor"] = modifiedByUser;
                            }
                            if (details.doesUpdateEditor && details.ModifiedBy != null)
                                GetUserID(details.ModifiedBy, out modifiedUserID);

                            if (modifiedUserID != -1)
                            {
                                modifiedByUser = web.AllUsers.GetByID(modifiedUserID);
                                item["Editor"] = modifiedByUser;
                            }
                            // With both IDs still -1, nothing was written, so no save is made.
                            if ((createdUserID != -1) || (modifiedUserID != -1))
                                item.UpdateOverwriteVersion();
                        }
                        #endregion
                    }
                }
                catch (Exception uc)
                {
                    // Only the message is passed on, and this exception reaches the outer catch in
                    // CreateChildControls, which records it.
                    throw new Exception(uc.Message);
                }
                finally
                {
                    // Runs on success and on failure, so approval that this call turned on is
                    // turned off again even after an exception. It relies on item having been
                    // found.
                    if (details.IsPublishNeeded)
                    {
                        if (ModerationON)
                        {
                            SPList list = item.ParentList;
                            list.EnableModeration =false ;
                            list.Update();
                        }
                    }
                    // Only the locals are cleared. The SharePoint objects themselves are not
                    // touched.
                    webFile = null;
                    item = null;

                }
            }

        }
        /// <summary>
        /// Updates the item system metadata.
        /// </summary>
        /// <param name="itemUrl">The file URL.</param>
        /// <param name="details">The details for updating the metadata.</param>
        /// <param name="web">The SharePoint Web containing the item</param>
        private void UpdateListItemSystemMetadata(string itemUrl, SPMetadataUpdateDetails details, SPWeb web)
        {
            // Kept outside the try so the finally can clear it.
            SPList spl = null;
            SPListItem item = null;
            if (web != null)
            {
                try
                {
                    // GetListItem resolves the URL to a list item. ParentList is read before the
                    // null check below, so a missing item throws into the catch that discards
                    // everything.
                    item = web.GetListItem(itemUrl);
                    spl = item.ParentList;
                    if (item != null)
                    {
                        SPUser createdByUser = web.CurrentUser;
                        SPUser modifiedByUser = web.CurrentUser;
                        DateTime createdDate = DateTime.Now;
                        DateTime modifiedDate = DateTime.Now;
                        int createdUserID = -1;
                        int modifiedUserID = -1;
                        bool update = false;
                        // SuppressVersion, AllowUnsafeUpdates and doesUpdateNone are not set by
                        // the caller in this class, so their values come from the details type's
                        // own initialisation.
                        if (details.SuppressVersion)
                        {
                            try
                            {
                                //If Workflow Enabled List Pre-Operations so that values are created to Set properties
                                if (details.AllowUnsafeUpdates)
                                {
                                    // The single '&' evaluates both sides. When the item has no
                                    // moderation information and the list has approval off, the
                                    // status is written as Draft and saved, then set to Approved
                                    // and flagged for the final save.
                                    if (item.ModerationInformation == null & !spl.EnableModeration)
                                    {
                                        item["_ModerationStatus"] = (int)SPModerationStatusType.Draft;
                                        item.SystemUpdate();
                                        item["_ModerationStatus"] = (int)SPModerationStatusType.Approved;
                                        update = true;
                                    }
                                }
                            }
                            catch (Exception exp)
                            {
                                // The wrapping ApplicationException is caught by this method's
                                // outer catch, so pre-update failures never reach the caller or
                                // the status label.
                                item = null;
                                throw new ApplicationException("Unable to perform pre-update operation " + exp.Message);
                            }
                        }
                        if (item != null)
                        {
                            #region "Created & Modified"
                            // Date errors are swallowed here, so a failure on Created or Modified
                            // does not stop the user updates.
                            try
                            {
                                if (details.doesUpdateCreated)
                                {
                                    // A date equal to DateTime.MinValue becomes the current time,
                                    // as in the other methods.
                                    createdDate = details.Created.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Created;
                                    item["Created"] = createdDate;
                                    update = true;
                                }
                                if (details.doesUpdateModified)
                                {
                                    modifiedDate = details.Modified.CompareTo(DateTime.MinValue) == 0 ? DateTime.Now : details.Modified;
                                    item["Modified"] = modifiedDate; ;
                                    update = true;
                                }
                            }
                            catch (Exception) { }
                            #endregion
                            #region "Created By & Modified By"
                            try
                            {
                                // Same fallback as the file and folder path: a bad or unknown ID
                                // gives the current user, and the finally writes Author whatever
                                // the lookup did.
                                if (details.doesUpdateAuthor)
                                {
                                    try
                                    {
                                        if (details.doesUpdateAuthor)
                                        {
                                            if (details.CreatedBy != null)
                                                GetUserID(details.CreatedBy, out createdUserID);
                                            if (createdUserID != -1)
                                                createdByUser = web.AllUsers.GetByID(createdUserID);
                                            else
                                                createdByUser = web.CurrentUser;

                                        }
                                        else
                                            createdByUser = web.CurrentUser;
                                    }
                                    catch (Exception)
                                    {
                                        createdByUser = web.CurrentUser;
                                    }
                                    finally
                                    {
                                        item["Author"] = createdByUser;
                                        update = true;
                                    }
                                }
                                // Editor follows the same steps: parse ModifiedBy, fetch the user,
                                // fall back to the current user, and write Editor in the finally.
                                if (details.doesUpdateEditor)
                                {
                                    try
                                    {
                                        if (details.doesUpdateEditor)
                                        {
                                            if (details.ModifiedBy != null)
                                                GetUserID(details.ModifiedBy, out modifiedUserID);
                                            if (modifiedUserID != -1)
                                                modifiedByUser = web.AllUsers.GetByID(modifiedUserID);
                                            else
                                                modifiedByUser = web.CurrentUser;

                                        }
                                        else
                                            modifiedByUser = web.CurrentUser;
                                    }
                                    catch (Exception)
                                    {
                                        modifiedByUser = web.CurrentUser;
                                    }
                                    finally
                                    {
                                        item["Editor"] = modifiedByUser;
                                        update = true;
                                    }
                                }
                            }
                            catch (Exception) { }
                            #endregion


                            #region "SAVE DETAILS"
                            // The status is applied only when the item has moderation information.
                            // Otherwise the requested status is ignored, with no error.
                            if (details.doesUpdateStatus)
                            {
                                if (item.ModerationInformation != null)
                                {
                                    item.ModerationInformation.Comment = details.Comment;
                                    item.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                    update = true;
                                }
                            }
                            else if (spl.EnableModeration)
                            {
                                if (details.SuppressVersion)
                                {
                                    try
                                    {
                                        if (item.ModerationInformation != null)
                                        {
                                            string comment = item.ModerationInformation.Comment;
                                            SPModerationStatusType status = item.ModerationInformation.Status;
                                            item.ModerationInformation.Comment = comment;
                                            item.ModerationInformation.Status = status;
                                            update = true;
                                        }

                                    }
                                    catch (Exception)
                                    { }
                                }
                            }
                            // Save choice: without SuppressVersion, Update makes a new version and
                            // restamps Modified and Editor. With it, doesUpdateNone picks
                            // SystemUpdate, and otherwise UpdateOverwriteVersion overwrites the
                            // current version.
                            if (update)
                            {
                                if (!details.SuppressVersion)
                                    item.Update();
                                else
                                {
                                    if (details.doesUpdateNone)
                                        item.SystemUpdate();
                                    else
                                        item.UpdateOverwriteVersion();
                                }
                            }
                            #endregion
                        }
                    }
                }
                catch (Exception) { }
                finally
                {
                    spl = null;
                    item = null;
                }

            }
        }

        /// <summary>
        /// To get user details in numeric format. So that User can be constructed irrespective of Login names
        /// </summary>
        /// <param name="id">The id.</param>
        /// <param name="userID">The user ID.</param>
        private void GetUserID(string id, out int userID)
        {
            // Parses the text as a base-ten integer ID, for example "17" gives 17. Non-numeric
            // text throws FormatException and a value outside the int range throws
            // OverflowException, and callers catch these or let them through.
            userID = int.Parse(id);
        }

        /// <summary>
        /// Creates an item or folder with the ID the caller chose. The ID field is made writable,
        /// the item is added and saved, then the field is made read-only again.
        /// </summary>
        private void CreateListItem(SPWeb web, SPList list, int id,string title, string folderURL, string itemType)
        {
            if (web != null)
            {
                try
                {
                    SPFileSystemObjectType _itemty = SPFileSystemObjectType.File;
                    // The list has to be saved with the ID field writable before the new item's ID
                    // can be assigned.
                    list.Fields[SPBuiltInFieldId.ID].ReadOnlyField = false;
                    list.Update();
                    // Only the exact text "0" makes a folder; anything else, including an empty
                    // field, makes a file-type item.
                    if (itemType == "0")
                        _itemty = SPFileSystemObjectType.Folder;

                    // The item is added at the given folder URL, with the chosen object type.
                    SPListItem f = list.Items.Add(folderURL, _itemty);
                    f[SPBuiltInFieldId.ID] = id;
                    f["Title"] = title;
                    f.Update();
                    // The read-only flag is restored and saved once the item exists, so later
                    // edits cannot change IDs.
                    list.Fields[SPBuiltInFieldId.ID].ReadOnlyField = true;
                    list.Update();
                }
                catch (Exception) { }
                finally
                {
                    list = null;
                }
            }
        }
    }
}
