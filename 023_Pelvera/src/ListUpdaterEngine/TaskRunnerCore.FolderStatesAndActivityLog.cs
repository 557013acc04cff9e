/*
 * Pushes imported folder metadata (dates, users and content approval status) to SharePoint, builds
 * the state strings and placeholder text recorded for exported items, and keeps the task's
 * delimited log files and progress reports. Folder metadata goes one of two ways. It is either a
 * single SPMetadataUpdateDetails request to _x64updater, or a client object model batch in
 * UpdateFolderItemMetadata that changes list versioning and moderation for the edit and restores
 * them in a server-side finally block. CreateTaskActivityPersistance must run first: it opens
 * TaskLog.txt, ErrorLog.txt and Dlm.txt, which WriteData, WriteError and WriteDlm append to, and
 * which CloseTaskActivityPersistance disposes. For each record, WriteData logs a row, sends errors
 * on to WriteError and IncrementErrorCount (whose sameErrorCount and jd drive bba), then clears
 * the shared error fields that AppendErrorDescription fills.
 */
using System;
using System.Collections.Generic;
using System.Text;
using __nd696e69bc17857f94b8e2375;
using System.Runtime.InteropServices;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Usage;
using Pelvera.Windows.Application.Text;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;
using Pelvera.DocKIT.Common;
using Pelvera.DocKIT.AllList.Updating.DocKITListManagement12;
using System.Linq.Expressions;
using Pelvera.DocKIT.AllList.Updating.Schema;
using System.Data;
using Pelvera.Windows.Application.Logging;
using System.IO;
using System.Linq;


namespace ListUpdaterEngine
{
	/// <summary>
    /// TaskRunnerCore class
    /// </summary>
    public partial class TaskRunnerCore : n, __nd696e69bc17857f94b8e2375.C0mct
    {
		/// <summary>
        /// This method is used to update the meta data for the given folder item, either through the event override or directly.
        /// 
        /// In case of a Folder update, the import settings will be used to reset the create/modified date/By and content approval status.
        /// </summary>
        /// <param name="exportSource">The export file/folder properties</param>
        /// <returns>A boolean value indicating whether to proceed with the update or not.</returns>
        private bool UpdateExportedFolderMetadata(RemoteSiteModel.LibraryFolder exportSource)
        {
            // _bDoDefaultOperation keeps its initial true on both paths below, so the returned
            // value does not depend on which branch runs or on whether anything was sent.
            bool _bDoDefaultOperation = true;
            // When _x64updater is present with bbs set, the update is handed to _x64updater as one
            // SPMetadataUpdateDetails request; otherwise the folder item is edited directly
            // through the client object model.
            if (_x64updater != null && _x64updater.bbs)
            {
                // UpdateType starts at UpdateNone and each enabled option ORs its own flag in. For
                // example, with only ImportFolderModifiedDate on and a UTC modified date captured,
                // UpdateType ends as UpdateSystemDates, SystemDateUpdateType as
                // UpdateLastModified, and Modified carries the UTC value.
                SPMetadataUpdateDetails spUpdateDetails = new SPMetadataUpdateDetails();
                spUpdateDetails.UpdateType = SPMetadataUpdateType.UpdateNone;
                spUpdateDetails.IsFolder = true;
                // AllowUnsafeUpdates is copied straight from the
                // AllowSP2010ListItemLastVersionSuppressUpdate setting, whatever other flags the
                // request ends up with.
                spUpdateDetails.AllowUnsafeUpdates = this._taskSettings.Metadata.AllowSP2010ListItemLastVersionSuppressUpdate;

                // Both conditions are required: a FolderContentApprovalStatus other than None adds
                // nothing when __ne8c9393ff2519c6b3e0ef511 returns false for _destinationList.
                if (this._destinationList.__ne8c9393ff2519c6b3e0ef511() && this._taskSettings.Metadata.FolderContentApprovalStatus !=  MetadataContentApprovalStatusOptions.None)
                {
                    spUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateApprovalStatus;
                    spUpdateDetails.ApprovalStatusType = this.iu;
                    spUpdateDetails.Comment = this.iv;
                }
                if (this._taskSettings.Metadata.ImportFolderCreatedDate || this._taskSettings.Metadata.ImportFolderModifiedDate)
                {
                    // One flag covers either date option, and SystemDateUpdateType records which
                    // dates apply; the two blocks below OR into it, so with both options on it
                    // becomes UpdateCreated | UpdateLastModified.
                    spUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemDates;
                    if (this._taskSettings.Metadata.ImportFolderCreatedDate)
                    {
                        spUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateCreated;
                        // DateTime.MinValue in _folderTimeCreatedUtc means no UTC created date was captured, so the
                        // local value in _folderTimeCreated is sent and tagged Local instead.
                        if (_folderTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            spUpdateDetails.CreatedKind = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.DateTimeKind.Local;
                            spUpdateDetails.Created = _folderTimeCreated;
                        }
                        else
                        {
                            spUpdateDetails.CreatedKind = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.DateTimeKind.Utc;
                            spUpdateDetails.Created = _folderTimeCreatedUtc;
                        }
                    }
                    if (this._taskSettings.Metadata.ImportFolderModifiedDate)
                    {
                        spUpdateDetails.SystemDateUpdateType |= SPSystemDateUpdateType.UpdateLastModified;
                        // Same fallback as the created date: _folderTimeLastModifiedUtc at DateTime.MinValue selects the
                        // local _folderTimeLastModified value and the Local kind.
                        if (_folderTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                        {
                            spUpdateDetails.ModifiedKind = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.DateTimeKind.Local;
                            spUpdateDetails.Modified = _folderTimeLastModified;
                        }
                        else
                        {
                            spUpdateDetails.ModifiedKind = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.DateTimeKind.Utc;
                            spUpdateDetails.Modified = _folderTimeLastModifiedUtc;
                        }
                    }
                }
                // One of ii or ij differing from "@@" is enough to add UpdateSystemUsers. Both
                // CreatedBy and ModifiedBy are then copied as they stand, even if one of them is
                // still "@@".
                if (this.ii != "@@" || this.ij != "@@")
                {

                    spUpdateDetails.UpdateType |= SPMetadataUpdateType.UpdateSystemUsers;
                    if (_taskSettings.Metadata.ImportFolderCreatedBy && _taskSettings.Metadata.ImportFolderModifiedBy)
                    {
                        spUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy | SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    else if (_taskSettings.Metadata.ImportFolderCreatedBy)
                    {
                        spUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateCreatedBy;
                    }
                    else
                    {
                        // This branch runs whenever ImportFolderCreatedBy is false, including when
                        // ImportFolderModifiedBy is also false; in that case only the
                        // last-modified user is flagged.
                        spUpdateDetails.SystemUserUpdateType = SPSystemUserUpdateType.UpdateLastModifiedBy;
                    }
                    spUpdateDetails.CreatedBy = this.ii;
                    spUpdateDetails.ModifiedBy = this.ij;
                }
                // The request is sent only if at least one flag was added. With every folder
                // option off and both ii and ij equal to "@@", nothing reaches _x64updater.
                if (spUpdateDetails.UpdateType != SPMetadataUpdateType.UpdateNone) 
                {
                    // The target is the folder's full URL from GetFullUrl. The direct path in
                    // UpdateFolderItemMetadata opens the folder by its server-relative URL
                    // instead.
                    this._x64updater.qRNq2Z(exportSource.GetFullUrl(), spUpdateDetails);
                }
            }
            else
            {
                // The direct path runs only when this check on the source's GetWeb() object
                // returns true.
                if (exportSource.GetWeb().__n3bb7b983834f2523ff7a01f9())
                {
                    // UpdateFolderItemMetadata runs its own checks and catches its own exceptions,
                    // so a failure there is only logged and this method still returns.
                    this.UpdateFolderItemMetadata(exportSource);
                }
            }
            
            return _bDoDefaultOperation;
        }

        /// <summary>
        /// This method is used to retrieve the ImportFile state of the ExportedValues text file 
        /// </summary>
        /// <param name="bExportSuccessful">bExportSuccessful</param>
        /// <param name="bNative">bNative</param>
        /// <returns></returns>
        private string GetImportFileDateState(bool bExportSuccessful, bool bNative)
        {
            // Returns "FILE|1" or "META|1" for a successful export, "FILE|0" or "META|0" for the
            // folder case, or an empty string when no date import applies or _x64updater has bbs or bbt
            // set.
            string _sResult = string.Empty;
            bool _bExportSuccessful = false;
            bool _bNative = false;
            try
            {
                _bExportSuccessful = bExportSuccessful;
                _bNative = bNative;
                // With Metadata null no option is read, and the result stays an empty string.
                if (this._taskSettings.Metadata != null)
                {
                    // bExportSuccessful selects between the file date options, which give the "|1"
                    // suffix, and the folder date options, which give "|0". For example, a
                    // successful export with ImportFileModifiedDate on, _x64updater null and
                    // bNative false returns "META|1".
                    if (_bExportSuccessful)
                    {

                        // File dates are only reported when the options ask for them and _x64updater will
                        // not do the update itself (_x64updater null, or neither bbs nor bbt set).
                        if ((this._taskSettings.Metadata.ImportFileCreatedDate || this._taskSettings.Metadata.ImportFileModifiedDate) &&
                            (_x64updater == null || (!this._x64updater.bbs && !this._x64updater.bbt)))
                        {
                            
                            // bNative chooses the "FILE" prefix, otherwise "META". The suffix is
                            // appended afterwards, so a non-empty result from this block is a
                            // prefix, a pipe and one digit.
                            if (_bNative)
                            {
                                _sResult = "FILE";
                            }
                            else
                            {
                                _sResult = "META";
                            }
                            _sResult += "|1";
                            
                        }
                    }
                    else
                    {
                        if (this._taskSettings.Metadata.ImportFolderCreatedDate || this._taskSettings.Metadata.ImportFolderModifiedDate)
                        {
                            // The folder branch applies the same _x64updater test as the file
                            // branch, but nested under the option check instead of joined with it.
                            if ((_x64updater == null || (!this._x64updater.bbs && !this._x64updater.bbt)))
                            {
                                if (_bNative)
                                {
                                    _sResult = "FILE";
                                }
                                else
                                {
                                    _sResult = "META";
                                }
                                _sResult += "|0";                                
                            }    
                        }
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DocKIT for SharePoint Online", "6.0.0.0", e.Message);
                // The catch appends "|0" to whatever had been built so far. An exception before a
                // prefix was set therefore returns just "|0".
                _sResult += "|0";
            }
            return _sResult;
        }

        /// <summary>
        /// This method is used to retrieve the ImportFileBy state of the ExportedValues text file 
        /// </summary>
        /// <param name="bExportSuccessful">bExportSuccessful</param>
        /// <param name="bNative">bNative</param>
        /// <returns></returns>
        private string GetImportFileUserState(bool bExportSuccessful, bool bNative)
        {
            // Returns "FILE|0" or "META|0" when a user import applies and _x64updater will not handle it,
            // otherwise an empty string; unlike the date state, both branches append "|0".
            string _sResult = string.Empty;
            bool _bExportSuccessful = false;
            bool _bNative = false;
            try
            {
                _bExportSuccessful = bExportSuccessful;
                _bNative = bNative;
                // A null Metadata leaves the result empty, as in GetImportFileDateState.
                if (this._taskSettings.Metadata != null)
                {
                    // A successful export checks the file user options, and otherwise the folder
                    // user options; either way _x64updater must be null or have neither bbs nor
                    // bbt set.
                    if (_bExportSuccessful)
                    {

                        if ((this._taskSettings.Metadata.ImportFileCreatedBy || this._taskSettings.Metadata.ImportFileModifiedBy) &&
                            (_x64updater == null || (!this._x64updater.bbs && !this._x64updater.bbt)))
                        {
                            
                            if(_bNative)
                            {
                                _sResult = "FILE";
                            }
                            else
                            {
                                _sResult = "META";
                            }
                            _sResult += "|0";
                            
                        }
                    }
                    else
                    {
                        if (this._taskSettings.Metadata.ImportFolderCreatedBy || this._taskSettings.Metadata.ImportFolderModifiedBy)
                        {
                            if (_x64updater == null || (!this._x64updater.bbs && !this._x64updater.bbt))
                            {
                                
                                // For example, a folder with ImportFolderModifiedBy on,
                                // _x64updater null and bNative true gives "FILE|0".
                                if (_bNative)
                                {
                                    _sResult = "FILE";
                                }
                                else
                                {
                                    _sResult = "META";
                                }
                                _sResult += "|0"; 
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DocKIT for SharePoint Online", "6.0.0.0", e.Message);
                // The catch appends "|0" to the partial result, so an early exception returns just
                // "|0".
                _sResult += "|0";
            }
            return _sResult;
        }

        /// <summary>
        /// This method is used to get the content approval status
        /// </summary>
        /// <param name="bExportSuccessful">bExportSuccessful</param>
        /// <param name="exportSource">exportSource</param>
        /// <returns></returns>
        private string GetContentApprovalState(bool bExportSuccessful, RemoteSiteModel.SiteList exportSource)
        {
            // Returns "Approved" or "Rejected" according to what __ne8c9393ff2519c6b3e0ef511
            // reports for exportSource. It returns an empty string when no approval option applies
            // or _x64updater has bbs or bbt set, and "Failed" on any exception.
            string _sResult = string.Empty;
            bool _bExportSuccessful = false;
            RemoteSiteModel.SiteList _exportFile = null;
            try
            {
                _exportFile = exportSource;
                _bExportSuccessful = bExportSuccessful;
                if (_bExportSuccessful)
                {
                    // Metadata is tested before its option is read, so a null Metadata
                    // short-circuits to an empty result instead of throwing.
                    if (_taskSettings.Metadata != null && _taskSettings.Metadata.FileContentApprovalStatus !=  MetadataContentApprovalStatusOptions.None &&
                        (_x64updater == null || (!this._x64updater.bbs && !this._x64updater.bbt)))
                    {
                        // exportSource is dereferenced only after the option and _x64updater tests
                        // pass. A null exportSource therefore gives "" when they fail and "Failed"
                        // when they pass.
                        if (_exportFile.__ne8c9393ff2519c6b3e0ef511())
                        {
                            _sResult = "Approved";
                        }
                        else
                        {
                            _sResult = "Rejected";
                        }
                    }
                }
                else
                {
                    // The folder case reads FolderContentApprovalStatus instead of
                    // FileContentApprovalStatus; the rest of the logic matches the file case.
                    if (_taskSettings.Metadata != null && _taskSettings.Metadata.FolderContentApprovalStatus != MetadataContentApprovalStatusOptions.None)
                    {
                        if (_x64updater == null || (!this._x64updater.bbs && !this._x64updater.bbt))
                        {
                            if (_exportFile.__ne8c9393ff2519c6b3e0ef511())
                            {
                                _sResult = "Approved";
                            }
                            else
                            {
                                _sResult = "Rejected";
                            }
                        }
                    }
                }                
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DocKIT for SharePoint Online", "5.7.0.0", e.Message);
                // "Failed" replaces any partial result, so callers can tell an exception apart
                // from the empty "not applicable" result.
                _sResult = "Failed";
            }
            return _sResult;
        }


        /// <summary>
        /// This method is used to get the image tag value 
        /// </summary>
        /// <param name="sPropertyValue">sPropertyValue</param>
        /// <param name="bIncludeImageTag">bIncludeImageTag</param>
        /// <returns></returns>
        private string GetImageTagValue(string sPropertyValue, bool bIncludeImageTag)
        {
            string _sTranslatedValue = string.Empty;
            // gl is read once and used only to fill the "[Export_Dockit_Import_User]" placeholder
            // in either branch.
            string _sExportLoginName = this.gl;
            try
            {
                // A null sPropertyValue makes the first Replace throw, and the catch turns that
                // into an empty string.
                _sTranslatedValue = sPropertyValue;
                if (bIncludeImageTag)
                {
                    // Replacements run in sequence on the growing string, so text inserted by one
                    // step is scanned by every later step. This first step turns each
                    // "[Export_Dockit_Import_Value]" in sPropertyValue into
                    // "[Export_Dockit_Import_Email_Value]" before any placeholder is filled.
                    _sTranslatedValue = _sTranslatedValue.Replace("[Export_Dockit_Import_Value]", "[Export_Dockit_Import_Email_Value]");
                    _sTranslatedValue = _sTranslatedValue.Replace("[Export_Dockit_Import_LoginName]", this.id);
                    // DateTime.Now.ToString() gives local time in the current culture's format, so
                    // the inserted date text depends on machine settings.
                    _sTranslatedValue = _sTranslatedValue.Replace("[Export_Dockit_Import_Date]", System.DateTime.Now.ToString());
                    _sTranslatedValue = _sTranslatedValue.Replace("[Export_Dockit_Import_Job]", this.fs);
                    // For example, a gl of "[Export_Dockit_Import_Value]" fills the user
                    // placeholder with "[Export_Dockit_Import_Email_Value]". A gl that already
                    // contains the email token is inserted unchanged.
                    if (_sExportLoginName.Contains("[Export_Dockit_Import_Email_Value]"))
                    {
                        _sTranslatedValue = _sTranslatedValue.Replace("[Export_Dockit_Import_User]", _sExportLoginName);
                    }
                    else
                    {
                        _sTranslatedValue = _sTranslatedValue.Replace("[Export_Dockit_Import_User]",  _sExportLoginName.Replace("[Export_Dockit_Import_Value]", "[Export_Dockit_Import_Email_Value]"));
                    }
                }
                else
                {
                    // Without the image tag no token is renamed and gl goes in as it is. The same
                    // four placeholders are filled, but User comes before Job here, whereas the
                    // other branch does Job first.
                    _sTranslatedValue = _sTranslatedValue.Replace("[Export_Dockit_Import_LoginName]", this.id);
                    _sTranslatedValue = _sTranslatedValue.Replace("[Export_Dockit_Import_Date]", System.DateTime.Now.ToString());
                    _sTranslatedValue = _sTranslatedValue.Replace("[Export_Dockit_Import_User]", _sExportLoginName);
                    _sTranslatedValue = _sTranslatedValue.Replace("[Export_Dockit_Import_Job]", this.fs);

                }
            }
            catch (Exception e)
            {
                // On any exception the partly substituted text is discarded and an empty string is
                // returned.
                _sTranslatedValue = "";
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Get Export Image URL Tag value", "GetImageTagValue", e.Message);
            }
            return _sTranslatedValue;
        }

        /// <summary>
        /// This method is used to update the meta data for the given File/Folder item.
        /// </summary>
        /// <param name="exportSource">The export file/folder properties</param>
        private void UpdateFolderItemMetadata(RemoteSiteModel.LibraryFolder exportSource)
        {
            try
            {
                // Nothing is done unless hd is not null and at least one folder date, user or
                // approval option is set.
                if (hd != null)
                {
                    if (_taskSettings.Metadata.ImportFolderCreatedDate || _taskSettings.Metadata.ImportFolderModifiedDate || _taskSettings.Metadata.ImportFolderCreatedBy || _taskSettings.Metadata.ImportFolderModifiedBy || _taskSettings.Metadata.FolderContentApprovalStatus != MetadataContentApprovalStatusOptions.None)                                                                                                            
                    {
                        // A new ClientContext is obtained from the source web's RequestManager on
                        // each call, so the queries below form their own batches.
                        ClientContext folderClientContext = exportSource.GetWeb().RequestManager.GetNewClientContext(exportSource.GetWeb().GetObjectUrl());
                        string _sServerURL = exportSource.GetRelativeUrl();
                        // The folder is reached through GetFolderByServerRelativeUrl and its
                        // ListItemAllFields, using the server URL from the export source.
                        Microsoft.SharePoint.Client.Folder file = folderClientContext.Web.GetFolderByServerRelativeUrl(_sServerURL);
                        ListItem liFolderItem = file.ListItemAllFields;
                        List folderList = liFolderItem.ParentList;
                        // The current user's Id is loaded here because the Author and Editor
                        // fallbacks below read Web.CurrentUser.Id while building the batch.
                        User _currentUser = folderClientContext.Web.CurrentUser;
                        folderClientContext.Load(_currentUser, c => c.Id);
                        folderClientContext.Load(folderList);
                        folderClientContext.Load(liFolderItem);
                        // This first round trip fills folderList, liFolderItem and the user Id
                        // before the settings snapshot and the field writes use them.
                        folderClientContext.ExecuteQuery();

                        // The library settings and the live list settings are captured as SPListSettings
                        // snapshots before any change; updates go ahead only when ol reports they
                        // match.
                        SPListSettings fLibrarySettings = new SPListSettings(_destinationList);
                        SPListSettings fListSeettings = new SPListSettings(folderList);
                        // When ol reports a mismatch between the two snapshots, the folder is left
                        // unchanged, the approval step is skipped, and no message is written.
                        if (fLibrarySettings.ol(fListSeettings))
                        {
                            // This flag records whether the approval status was already written
                            // inside the batch, so the separate approval step further down does
                            // not write it again.
                            bool _bContentApprovalUpdateCompletedViaItemInsert = false;
                            bool _bDone = true;
                            if (_bDone)
                            {                                                                                                       // Update of Itemwise Created, Modified SystemDates and Users  
                                if (_taskSettings.Metadata.ImportFolderCreatedDate || _taskSettings.Metadata.ImportFolderModifiedDate || _taskSettings.Metadata.ImportFolderCreatedBy || _taskSettings.Metadata.ImportFolderModifiedBy)
                                {
                                    // ExceptionHandlingScope queues the try, catch and finally
                                    // parts to run on the server as one unit. No list or item
                                    // change below is sent until the ExecuteQuery after the scope.
                                    ExceptionHandlingScope _batchScope = new ExceptionHandlingScope(folderClientContext);
                                    using (_batchScope.StartScope())
                                    {
                                        using (_batchScope.StartTry())
                                        {
                                            // When the approval status is Approved on a list that
                                            // passes __ne8c9393ff2519c6b3e0ef511, the status and
                                            // comment are written before versioning is touched,
                                            // and the flag is set.
                                            if (_destinationList.__ne8c9393ff2519c6b3e0ef511() && iu == SPContentApprovalStatusType.Approved)
                                            {
                                                liFolderItem[kj.Content_Approval_Status] = (int)this.iu;
                                                liFolderItem[kj.ContentApprovalStatus] = this.iv;
                                                liFolderItem.Update();
                                                _bContentApprovalUpdateCompletedViaItemInsert = true;
                                            }
                                            else if (_destinationList.__ne8c9393ff2519c6b3e0ef511() == false && _destinationList.__n1c5b1d8e326d96069b1abf1a())
                                            {
                                                // Moderation is switched on only when _destinationList reports the
                                                // first condition false and the second true; the
                                                // finally block sets it back to the snapshot value.
                                                folderList.EnableModeration = true;
                                                folderList.Update();
                                            }
                                            
                                            // version manipulation
                                            folderList.EnableVersioning = false;
                                            // Turning versioning off is queued before the field
                                            // writes. The finally part restores EnableVersioning,
                                            // EnableMinorVersions and EnableModeration from the
                                            // fListSeettings snapshot taken before any change.
                                            folderList.Update();

                                            if (_taskSettings.Metadata.ImportFolderCreatedDate)
                                            {
                                                // Same MinValue fallback as in the _x64updater path: no UTC
                                                // created date means the local _folderTimeCreated value is used.
                                                if (_folderTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                                                {
                                                    liFolderItem[kj.Created] = _folderTimeCreated;
                                                }
                                                else
                                                {
                                                    liFolderItem[kj.Created] = _folderTimeCreatedUtc;
                                                }
                                            }
                                            if (_taskSettings.Metadata.ImportFolderModifiedDate)
                                            {
                                                if (_folderTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                                                {
                                                    liFolderItem[kj.Modified] = _folderTimeLastModified;
                                                }
                                                else
                                                {
                                                    liFolderItem[kj.Modified] = _folderTimeLastModifiedUtc;
                                                }
                                            }

                                            if (this._taskSettings.Metadata.ImportFolderCreatedBy)
                                            {
                                                // When ii is "@@", or when ImportFolderCreatedBy is
                                                // off, Author is set to the current user's Id. So
                                                // every batch built here writes Author.
                                                if (ii == "@@")
                                                {
                                                    liFolderItem[kj.Author] = folderClientContext.Web.CurrentUser.Id;
                                                }
                                                else
                                                {
                                                    liFolderItem[kj.Author] = ii;
                                                }
                                            }
                                            else
                                            {
                                                liFolderItem[kj.Author] = folderClientContext.Web.CurrentUser.Id;
                                            }
                                            if (this._taskSettings.Metadata.ImportFolderModifiedBy)
                                            {
                                                // Editor follows the same rule with ij and
                                                // ImportFolderModifiedBy, so it is also written in
                                                // every case.
                                                if (ij == "@@")
                                                {
                                                    liFolderItem[kj.Editor] = folderClientContext.Web.CurrentUser.Id;
                                                }
                                                else
                                                {
                                                    liFolderItem[kj.Editor] = ij;
                                                }
                                            }
                                            else
                                            {
                                                liFolderItem[kj.Editor] = folderClientContext.Web.CurrentUser.Id;
                                            }

                                            // For Approved, moderation is turned off and the
                                            // approval fields are set again so they go out with
                                            // the single Update below. Pending only marks the step
                                            // as done without writing anything, which also skips
                                            // the later approval step.
                                            if (_destinationList.__ne8c9393ff2519c6b3e0ef511())
                                            {
                                                if (iu == SPContentApprovalStatusType.Approved)
                                                {
                                                    folderList.EnableModeration = false;
                                                    folderList.Update();
                                                    liFolderItem[kj.Content_Approval_Status] = (int)this.iu;
                                                    liFolderItem[kj.ContentApprovalStatus] = this.iv;
                                                    _bContentApprovalUpdateCompletedViaItemInsert = true;
                                                }
                                                else if (iu == SPContentApprovalStatusType.Pending)
                                                {
                                                    _bContentApprovalUpdateCompletedViaItemInsert = true;
                                                }
                                            }

                                            // This one Update covers every field set in the try
                                            // part, including the approval fields from the
                                            // Approved branch above.
                                            liFolderItem.Update();
                                        }
                                        // With an empty catch, a server error raised in the try
                                        // part is handled inside the scope. ExecuteQuery does not
                                        // throw for it, and the method goes on to the approval
                                        // step and the settings check.
                                        using (_batchScope.StartCatch())
                                        {
                                        }
                                        using (_batchScope.StartFinally())
                                        {
                                            // The finally part runs on the server whether or not
                                            // the try part failed, so the list settings are
                                            // restored even when a field write is rejected.
                                            folderList.EnableVersioning = fListSeettings.oj;    // reset back
                                            folderList.EnableMinorVersions = fListSeettings.ok;
                                            folderList.EnableModeration = fListSeettings.hcjhI;
                                            folderList.Update();
                                        }
                                    }
                                    // This ExecuteQuery sends the whole queued scope together with
                                    // a reload of liFolderItem.
                                    folderClientContext.Load(liFolderItem);
                                    folderClientContext.ExecuteQuery();
                                }
                            }
                            // For example, with only FolderContentApprovalStatus set, the batch
                            // above is skipped and the flag stays false, so iu and iv are written
                            // here in a separate round trip. The same happens when iu was neither
                            // Approved nor Pending inside the batch.
                            if (_destinationList.__ne8c9393ff2519c6b3e0ef511() && _bContentApprovalUpdateCompletedViaItemInsert == false && _taskSettings.Metadata.FolderContentApprovalStatus !=  MetadataContentApprovalStatusOptions.None)           // content approval status update
                            {
                                    liFolderItem[kj.Content_Approval_Status] = (int)this.iu;
                                    liFolderItem[kj.ContentApprovalStatus] = this.iv;
                                    liFolderItem.Update();

                                    folderClientContext.ExecuteQuery();
                                
                            }

                            // A fresh snapshot taken after the updates is compared with the
                            // library snapshot. A mismatch is only logged at debug level; nothing
                            // is restored here.
                            SPListSettings fListSettingsRvtr = new SPListSettings(folderList);
                            if (fLibrarySettings.ol(fListSettingsRvtr) == false)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("UpdateFileMetadata", "6621", "EntityRestore", "DEBUG : Entity Restore failed due to Metadata update.");
                            }
                        }   // if-end of LibrarySettings snap and restore
                    }
                } 
            }
            catch (Exception e)
            {
                // Any client-side exception, including one from either ExecuteQuery, ends the
                // method here with code 6611 logged, and the caller is not told.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("UpdateFileMetadata", "6611", "UpdateFileMetadata", e.Message);
            }            
        }

		/// <summary>
        /// module TaskRunnerEventSource
        /// </summary>
        public __nd696e69bc17857f94b8e2375.ExportEventSource TaskRunnerEventSource
        {
            get
            {
                return this._eventSource;
            }
        }

		/// <summary>
        /// This property points to the export result
        /// </summary>
        public Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResult baz
        {
             get
            {
                // jb is the object CloseTaskActivityPersistance disposes and sets to null, so baz
                // returns null once the logs are closed.
                return this.jb;
            }
        }

        /// <summary>
        /// This method is used to create the task activity persistence objects
        /// </summary>
        /// <param name="activityLogPath">activityLogPath</param>
        /// <returns></returns>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            bool blnReturn = false;
            try
            {
                // The paths are joined by plain string concatenation. activityLogPath plus
                // ErrorLogPath must therefore form a folder path ending in a separator, or the
                // file names appended below will not land inside taskLogFolder.
                this.taskLogFolder = activityLogPath + Pelvera.DocKIT.CollectorRuntimes.ErrorLogPath;
                // _taskRunUpdationPath is set here but is not used anywhere else in this method.
                _taskRunUpdationPath =activityLogPath + Pelvera.DocKIT.CollectorRuntimes.TaskLogPath;
                if (!System.IO.Directory.Exists(this.taskLogFolder))
                {
                    // CreateDirectory also creates any missing parent folders of taskLogFolder.
                    System.IO.Directory.CreateDirectory(this.taskLogFolder);
                }

                // An empty JetTextDelimiter falls back to a tab. WriteData, WriteError and
                // WriteDlm apply the same fallback, so all three files share one separator.
                string sDelim = Pelvera.Windows.Application.Usage.Product.JetTextDelimiter;
                if (sDelim == string.Empty)
                {
                    sDelim = "\t";
                }
                
                // Passing false for append truncates any TaskLog.txt from an earlier run.
                // Encoding.Unicode writes UTF-16 little-endian with a byte order mark.
                iw = new System.IO.StreamWriter(this.taskLogFolder + "TaskLog.txt", false, System.Text.Encoding.Unicode);
                // The header has nine quoted columns. WriteData writes nine values in matching
                // positions, so the header and the row format must be changed together.
                iw.WriteLine(Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.ChronologicalSequenceNo)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.Task)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.DateTimeStamp)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.UserComputerStamp)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.ExportedValues)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.ErrorNo)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.ErrorCategory)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.ErrorDescription)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.AttemptNo)
                    );
                iw.Flush();
                // ErrorLog.txt gets the same nine-column header, because WriteError writes the
                // same nine fields as WriteData.
                ix = new System.IO.StreamWriter(this.taskLogFolder + "ErrorLog.txt", false, System.Text.Encoding.Unicode);
                ix.WriteLine(Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.ChronologicalSequenceNo)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.Task)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.DateTimeStamp)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.UserComputerStamp)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.ExportedValues)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.ErrorNo)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.ErrorCategory)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.ErrorDescription)
                    + sDelim + Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.AttemptNo)
                    );
                ix.Flush();
                // Dlm.txt is opened empty, truncating any earlier file, and receives nothing until
                // WriteDlm is called with a row.
                iy = new System.IO.StreamWriter(this.taskLogFolder + "Dlm.txt", false, System.Text.Encoding.Unicode);
                this.ja = true; // header of dlm.txt is written with the first record
                iy.Flush();
                blnReturn = true;
            }
            catch (Exception e)
            {
                blnReturn = false;
                // When a step throws, writers opened before it stay assigned and open, and false
                // is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DefaultRuntime", "CreateTaskActivityPersistance", e.Message);
            }
            return blnReturn;
        }

        /// <summary>
        /// This method is used to close the task activity persistence objects
        /// </summary>
        /// <returns></returns>
        public bool CloseTaskActivityPersistance()
        {
            // task log text file manipulation
            this.iw.Flush();
            // Every writer and table here is used without a null check. This must follow a
            // successful CreateTaskActivityPersistance and run only once; a second call fails on
            // the first Flush.
            this.iw.Close();
            this.iw.Dispose();
            // Nulling each writer makes the null checks in WriteData, WriteError and WriteDlm skip
            // writing from now on, instead of writing to a disposed stream.
            this.iw = null;
            // error log text file manipulation
            this.ix.Flush();
            this.ix.Close();
            this.ix.Dispose();
            this.ix = null;
            this.iy.Flush();
            this.iy.Close();
            this.iy.Dispose();
            this.iy = null;
            this.ZKG82Z = null;
            // trackTable and jb are disposed and then nulled, so any later use of them through
            // these fields finds null.
            this.trackTable.Dispose();
            this.trackTable = null;
            this.jb.Dispose();
            this.jb = null;
            return true;
        }

		/// <summary>
        /// This method is used to determine if an export can be resumed (whether counting as an error)
        /// </summary>
        public bool bba
        {
            get
            {
                // A job stays resumable until the same error number (jd equal to ResultNumber) has been
                // counted 1000 times; any other error number leaves it resumable.
                if (this.jd == ResultNumber)
                {
                    // IncrementErrorCount resets sameErrorCount to 0 on the first occurrence of an
                    // error number and adds one on each counted repeat. So the 1001st consecutive
                    // counted occurrence of one number reaches 1000 and makes this false.
                    if (this.sameErrorCount >= 1000)
                    {
                        // no longer resumable as a job can throw error only upto 1000 time
                        return false;
                    }
                    return true;
                }
                else
                {
                    // resumable if error does not match
                    return true;
                }
            }
        }

		/// <summary>
        /// Method used to check ErrorNumber parameter and increment the error count
        /// </summary>
        public void IncrementErrorCount()
        {
            try
            {
                // Checking whether the specific actual error needs to be counted as errors or not
                if (_taskSettings.ErrorNumbers.Contains(this.ResultNumber))
                {
                    // A repeat is counted only if ResultNumber is in ErrorNumbers, equals jd, and
                    // CountAsError is on; otherwise the count restarts at 0 for the new number.
                    // For example, with -5 in ErrorNumbers, results -5, -5, -7 give counts 0, 1,
                    // 0, and jd ends at -7.
                    if (this.jd == ResultNumber && this._taskSettings.Metadata.CountAsError)
                    {
                        sameErrorCount++;
                    }
                    else
                    {
                        sameErrorCount = 0;
                        this.jd = ResultNumber;
                    }
                }
                else
                {
                    sameErrorCount = 0;
                    this.jd = ResultNumber;
                }
            }
            catch (Exception e)
            {
                // A null Metadata or ErrorNumbers throws before any change, so the count and jd
                // stay as they were and only a log entry is written.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DefaultRuntime", "IncrementErrorCount()", e.Message);
            }
        }

        /// <summary>
        /// This method is used to determine if any file is exported
        /// </summary>
        public bool bbb
        {
            get
            {
                return this.iz;
            }
        }

		/// <summary>
        /// Method used to write data into logger text files
        /// </summary>
        private void WriteData()
        {
            try
            {
                string sTxtEnclosure = Pelvera.Windows.Application.Usage.Product.JetTextDelimiter;
                if (sTxtEnclosure == string.Empty)
                {
                    sTxtEnclosure = "\t";
                }                
                // Nothing is written or reset while iw is null, that is before
                // CreateTaskActivityPersistance or after CloseTaskActivityPersistance.
                if (this.iw != null)
                {
                    // Format index 0 is the separator and indexes 1 to 9 are the fields, so each
                    // row is nine quoted values joined by the separator, lining up with the
                    // nine-column header.
                    iw.WriteLine("{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}{0}{7}{0}{8}{0}{9}"
                        , sTxtEnclosure
                        , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this.jm)
                        , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this._actionDestination)
                        , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this._actionDestinationFileVersion)
                        , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(ResultNumber)
                        , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this.ResultRemarks)
                        , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this._actionStatus)
                        , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this._actionBaseUrl)
                        , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this._actionReferenceValue)
                        , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this.errorDetails)
                        );
                    iw.Flush();
                    // For example, ResultNumber 0 with empty ResultRemarks is logged only to
                    // TaskLog.txt. ResultNumber -2, or any non-empty ResultRemarks, also counts as
                    // a failure.
                    if (this.ResultNumber < 0 || this.ResultRemarks != string.Empty) // if an error has occured (other than informational update)
                    {
                        // this is a failed export - switch failed counter
                        failedCount++;
                        // WriteError must run before the fields are cleared below, because it
                        // writes the same ResultRemarks and errorDetails to ErrorLog.txt.
                        this.taskErrorCount++;
                        // Persist error log when it have error messages
                        this.WriteError();
                        // increment error counter for resumption control
                        this.IncrementErrorCount();
                    }
                    // Status "1300" is reported through TrackListItemProcessCount, then the error columns are cleared so
                    // the next record does not carry this row's errors.
                    updateResult = UpdateResult.Incomplete;
                    _actionStatus = "1300";
                    this.TrackListItemProcessCount();
                    _actionStatus = string.Empty;
                    // Clearing happens after every written row, so AppendErrorDescription starts
                    // each record from empty text.
                    ResultRemarks = string.Empty;
                    errorDetails = string.Empty;
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DefaultRuntime", "WriteData", e.Message);
            }
        }

        /// <summary>
        /// Method used to write in error log file
        /// </summary>
        private void WriteError()
        {
            try
            {
                string sTxtEnclosure = Pelvera.Windows.Application.Usage.Product.JetTextDelimiter;
                if (sTxtEnclosure == string.Empty)
                {
                    sTxtEnclosure = "\t";
                }
                // Writes the same nine fields in the same order as WriteData's row, and writes
                // nothing while ix is null.
                if (this.ix != null)
                {
                    ix.WriteLine("{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}{0}{7}{0}{8}{0}{9}"
                    , sTxtEnclosure
                    , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this.jm)
                    , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this._actionDestination)
                    , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this._actionDestinationFileVersion)
                    , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(ResultNumber)
                    , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this.ResultRemarks)
                    , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this._actionStatus)
                    , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this._actionBaseUrl)
                    , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this._actionReferenceValue)
                    , Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(this.errorDetails));
                    ix.Flush();
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DefaultRuntime", "WriteError", e.Message);
            }
        }

        /// <summary>
        /// Method used to write in dlm file
        /// </summary>
        /// <param name="_row">_row</param>
        /// <param name="_bUploadedBarExceedLimit">_bUploadedBarExceedLimit</param>
        private void WriteDlm(DataRow _row, string _bUploadedBarExceedLimit)
        {
            try
            {
                string sTxtEnclosure = Pelvera.Windows.Application.Usage.Product.JetTextDelimiter;
                if (sTxtEnclosure == string.Empty)
                {
                    sTxtEnclosure = "\t";
                }

                // A null row, or a missing writer, is ignored without writing anything.
                if (this.iy != null && _row != null)
                {
                    if (this.ja) // for header
                    {
                        // The header is built from the first row's table columns plus a final
                        // MultipleBarcodesFoundInRecord column. Since ja is cleared afterwards,
                        // later rows must share that column layout to line up.
                        foreach (DataColumn dc in _row.Table.Columns)
                        {
                            iy.Write(Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(dc.ColumnName) + sTxtEnclosure);
                        }
                        iy.WriteLine(Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(Pelvera.DocKIT.CollectorTags.MultipleBarcodesFoundInRecord));
                        this.ja = false;
                    }
                    foreach (DataColumn dc in _row.Table.Columns)
                    {
                        // Each cell is written as a quoted value followed by the separator, so the
                        // last data column is also separated from the extra value that ends the
                        // line.
                        iy.Write(Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(_row[dc]) + sTxtEnclosure);
                    }
                    // _bUploadedBarExceedLimit fills the extra column and ends the line; the Flush
                    // after it keeps each record on disk as soon as it is written.
                    iy.WriteLine(Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(_bUploadedBarExceedLimit));
                    iy.Flush();
                }
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ProcessErrorLog", "WriteINV", e.Message);
            }
        }

		/// <summary>
        /// Method used to initialise trace varaibles
        /// </summary>
        private void InitializeTraceVariables()
        {
            // Resets the run's counters and error columns to a starting state. Call it before a
            // run, since WriteData increments failedCount and taskErrorCount from these values.
            this.totalSize = 0;
            this.jq = 0;
            handledItemCount = 0;
            WgTMFZ = 0;
            this.jx = 0;
            this.jy = 0;

            this.jz = 0;
            this.jw = 0;
            overwrittenCount = 0;

            this.taskErrorCount = 0;
            this.kb = 0;
            // exception and error counters
            this.kc = 0;
            this.kd = 0;

            // Counting of failed files
            this.failedCount = 0;
            updateResult = UpdateResult.Incomplete;
            
            // reset error log columns
            ResultRemarks = string.Empty;
            errorDetails = string.Empty;
            _actionStatus = string.Empty;
            // jm gets the current time here, and WriteData and WriteError write it as the first
            // field of each row.
            this.jm = System.DateTime.Now;
        }

		/// <summary>
        /// This method is used to send the processed values to the TaskRunner event source
        /// </summary>
        private void CalculateProcessedValue()
        {
            try
            {
                // Calculate progress percentage in current batch

                if (this._canIncludeInOverallProgress)
                {
                    // Progress is the current batch index ke times percentPerStep plus the share of currentStepPercent
                    // over _importSourceCount. _importSourceCount of 0 gives infinity or NaN, and the (int) cast below then gives
                    // an undefined value.
                    this.progressPercentage = (Convert.ToDouble(this.percentPerStep) * this.ke) + ((double)this.currentStepPercent / (double)this._importSourceCount);
                }

                // When _canIncludeInOverallProgress is false, the previous progressPercentage is
                // sent unchanged. For example, percentPerStep 10, ke 2, currentStepPercent 50 and
                // _importSourceCount 5 give 10 × 2 + 50 / 5 = 30. nextPercentage carries only the
                // count as text.
                string nextPercentage = this._importSourceCount.ToString();

                // ke + 1 makes the displayed index one-based, so ke 0 with five sources fills
                // BatchStatus with 1 and 5.
                string percentageStatus = String.Format(Queries.BatchStatus, (this.ke + 1).ToString(), this._importSourceCount.ToString());

                // The three texts reuse the ExportTraceText format with different counter pairs:
                // handled and jz, jw and jv, file errors and jt.
                string successTextInfo = String.Format(Queries.ExportTraceText, handledItemCount.ToString(), jz.ToString());
                string warningTextInfo = String.Format(Queries.ExportTraceText, jw.ToString(), jv.ToString());
                string errorTextInfo = String.Format(Queries.ExportTraceText, _fileErrors.ToString(), jt.ToString());

                // The (int) cast truncates, so a progress of 30.9 is reported as 30.
                this._eventSource.OnTaskRunnerStatusUpdate(this._actionName, (int)this.progressPercentage, nextPercentage, successTextInfo, errorTextInfo, warningTextInfo, percentageStatus, 2);
            }
            catch (Exception e)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("DefaultRuntime", "CalculateProcessedValue", e.Message);
            }
        }

        /// <summary>
        /// This method is used to get the document url
        /// </summary>
        /// <param name="exportObject">exportObject</param>
        private void GetDocUrl(RemoteConnection.__n9d3725be7786878e408922eb exportObject)
        {
            if(exportObject != null)
            {
                try
                {
                    // Both fields are cleared first so that values from the previous item do not
                    // carry over when no branch matches.
                    _actionBaseUrl = string.Empty;  // reset server file url
                    _actionReferenceValue = string.Empty;  // reset export URL
                    RemoteSiteModel.LibraryFolder _exportFile;
                    RemoteSiteModel.ExportItem _exportFolder;

                    // The type test compares with GetType exactly rather than using is or as. An
                    // instance of a subclass of LibraryFolder or ExportItem therefore matches
                    // neither branch, and both fields stay empty.
                    if (typeof(RemoteSiteModel.LibraryFolder).Equals(exportObject.GetType()))
                    {
                        _exportFile = exportObject as RemoteSiteModel.LibraryFolder;
                        // When the file equals _destinationList's own item, the values come from _destinationList, and _actionDestinationFileVersion is
                        // set only in this branch.
                        if (_exportFile.Equals(_destinationList.RootFolder()))        // sharepoint model
                        {
                            _actionBaseUrl = this._destinationList.GetWeb().GetObjectUrl();
                            _actionReferenceValue = this._destinationList.BYp5WZ();
                            _actionDestinationFileVersion = this._destinationList.GetObjectVersion().ToString();
                        }
                        else
                        {
                            _actionBaseUrl = _exportFile.__nd8854e557838932bfe799d76().GetFullUrl(); 
                            // A non-empty _referenceColumnInternalName names a property whose value is used as the export
                            // URL; an empty result falls back to RpBinZ. _referenceColumnInternalName must not be null,
                            // because Trim is called on it.
                            if (string.IsNullOrEmpty(_referenceColumnInternalName.Trim()) == false)
                            {
                                // ToString is called on the property value, so a null value
                                // throws. The catch then logs the column name, and _actionBaseUrl
                                // keeps the value already set while _actionReferenceValue stays
                                // empty.
                                _actionReferenceValue = (_exportFile.GetListItemProperties() != null) ? _exportFile.GetListItemProperties()[_referenceColumnInternalName].ToString() : string.Empty;                                
                            }
                            if(string.IsNullOrEmpty(_actionReferenceValue))
                            {
                                _actionReferenceValue = _exportFile.RpBinZ();
                            }
                        }
                    }
                    else if(typeof(RemoteSiteModel.ExportItem).Equals(exportObject.GetType()))
                    {
                        _exportFolder = exportObject as RemoteSiteModel.ExportItem;
                        // The folder branch takes the base URL the same way as the file branch and
                        // differs only in its reference fallback.
                        _actionBaseUrl = _exportFolder.__nd8854e557838932bfe799d76().GetFullUrl(); 
                        if (string.IsNullOrEmpty(_referenceColumnInternalName.Trim()) == false)
                        {
                            _actionReferenceValue = (_exportFolder.GetListItemProperties() != null) ? _exportFolder.GetListItemProperties()[_referenceColumnInternalName].ToString() : string.Empty;
                        }
                        if (string.IsNullOrEmpty(_actionReferenceValue))
                        {
                            // For folders the fallback is _referenceValue when set, otherwise RpBinZ.
                            _actionReferenceValue = (string.IsNullOrEmpty(_referenceValue)) ? _exportFolder.RpBinZ() : _referenceValue;
                        }
                    }
                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("GetDocUrl", "CFN4", e.Message, this._referenceColumnInternalName);
                }
            }
            else
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("GetDocUrl", "CFN4", "NA, export object is null");
                // With no export object, both fields are emptied so the next WriteData row does
                // not reuse the previous item's URLs.
                _actionBaseUrl = string.Empty;
                _actionReferenceValue = string.Empty;
            }            
        }

        /// <summary>
        /// This method is used to append the given error description to the ResultRemarks and errorDetails variables to be written to the error log
        /// </summary>
        /// <param name="message">message</param>
        /// <param name="bAppendNewLine">bAppendNewLine</param>
        private void AppendErrorDescription(string message, bool bAppendNewLine)
        {
            // A null or empty message changes neither ResultRemarks nor errorDetails.
            if (!string.IsNullOrEmpty(message))
            {
                // append to ResultRemarks
                if (bAppendNewLine)
                {
                    // With bAppendNewLine, messages build ResultRemarks one per line, with no duplicate
                    // newline when the text already ends with one.
                    if (ResultRemarks != string.Empty)
                    {
                        if (!ResultRemarks.EndsWith(System.Environment.NewLine))
                        {
                            ResultRemarks += System.Environment.NewLine;
                        }
                    }
                    // For example, ResultRemarks "Timeout" and message "Retry failed" with
                    // bAppendNewLine give "Timeout", then a newline, then "Retry failed".
                    ResultRemarks += message;
                }
                else
                {
                    // Otherwise the message goes to errorDetails on its own line, indented by two spaces
                    // unless it already starts with them.
                    if (!string.IsNullOrEmpty(errorDetails))
                    {
                        errorDetails +=  System.Environment.NewLine;
                    }
                    if (!message.StartsWith("  "))
                    {
                        message = "  " + message;
                    }
                    // For example, starting from empty errorDetails, messages "a" and "  b" give "
                    // a", a newline, then "  b", with no extra indent added to the second.
                    errorDetails += message;
                }
            }
        }

		/// <summary>
        /// This property points to the Library Settings
        /// </summary>
        public Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings bbc
        {
            get
            {
                // Returns the set built by the latest LoadLibrarySettings call.
                return logDataSet;
            }
        }

		/// <summary>
        /// Method to load library settings for import
        /// </summary>
        private void LoadLibrarySettings()
        {
            // Each call builds a new LibrarySettings and caches its tables in the fields below.
            // All of them point into the same new set, and tables taken from a previous set no
            // longer belong to bbc.
            logDataSet = new LibrarySettings();
            this.je = logDataSet.ExportLibraryPair;

            libraryTable = logDataSet.Library;
            _associatedFieldTable = logDataSet.AssociatedField;
            lOsF0Z = logDataSet.ContentType;
            this.jf = logDataSet.LibraryColumn;
            this.jg = logDataSet.ExternalContentType;
        }
    }
}
