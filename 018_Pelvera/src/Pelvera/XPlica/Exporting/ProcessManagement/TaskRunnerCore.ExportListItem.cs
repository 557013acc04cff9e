/*
 * Copies one source list item, with its selected file versions, into a destination folder. The
 * outcome goes into shared per-action fields and counters, which a finally block reports through
 * TrackImportProcess, AddImportedItems and UpdateRunnerUI. ExportListItem first prepares and
 * begins the item export. It then writes each chosen older version in order, followed by the
 * current version; newsfeed posts and replies take a separate path that creates destination items
 * at IDs computed from the feed ID. Local flags decide the final accounting: an item that began
 * but wrote nothing counts as ignored, a written item is added to the imported items and product
 * statistics, and errors and skips are tracked. The helpers copy welcome page and navigation
 * settings to a target web, and clear all base permissions of a named role definition, each
 * through a site collection ClientContext.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.XPlicaCommon;
using Pelvera.XPlica.Xml;
using PlicaRemoting = Pelvera.XPlica.Remoting;
using SpRemoting = Pelvera.SharePoint.Remoting;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.WorkflowServices;
using LogStatus = Pelvera.DMS.LogStatus;
using TaxonomyFieldValue = Microsoft.SharePoint.Client.Taxonomy.TaxonomyFieldValue;
using static Pelvera.SharePoint.Remoting.SPVersionFamily;
using FileOptions = Pelvera.XPlica.Exporting.Model.FileOptions;
using System.Linq.Expressions;
using System.Linq;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Export List Item Methods

        /// <summary>
        /// Exports one item. It runs the preparation chain and, when the version mode and source
        /// SharePoint version allow, writes each chosen older version before the current one.
        /// _targetItem carries the destination item between these writes and is cleared at the end.
        /// The local flags bIgnored, bContinue and bIgnoredUpdate are read in the finally block,
        /// which turns them into the ignored, imported or tracked outcome, so each path through the
        /// method has to leave them consistent.
        /// </summary>
        void ExportListItem (XPlicaSPListItem sourceItem, XPlicaSPFolder destinationFolder, double innerProcessIndex, bool doesListCreatedByXPlica)
        {
            // bContinue holds the result of the last write. Only when it is true and bIgnored is
            // false does the finally block record the item as imported.
            bool bContinue = false;
            // Guards the versioning-not-enabled branch that follows the current version step; it
            // starts false on every call.
            bool bCounterFix = false;
            // bIgnored becomes true once the export has begun and is cleared as soon as a version
            // or the current item reaches a write. If it is still true at the end, the item is
            // counted as ignored.
            bool bIgnored = false;
            // bIgnoredUpdate requests a TrackImportProcess call. Inside the version loop it is
            // reset for each version, so each failed version is tracked on its own.
            bool bIgnoredUpdate = false;
            // currentVersion counts the versions handed to WriteListItem, starting at 1, and is
            // checked by CanAllowToMigrateVersions before each write, including the current
            // version.
            int currentVersion = 1;

            // SP object visibility is switched on only when the ROM web service is not accessible
            // and the task is set to use the CSOM API.
            destinationFolder.RequestManager.SetSPObjectVisible (!IsRomWSAccessible && _taskSettings.ItemOptions.UseCsomApi);

            try
            {
                InitializeListItemExport (sourceItem);

                // Writes the source version label to the exporting log before any export work
                // starts.
                ErrorLog.ActiveErrorLogWriter.WriteToLog (XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage ("ERR892"), sourceItem.VersionLabel.ToString());

                // Both the list and the item must pass preparation; otherwise the else branch
                // below marks the item as skipped or ignored.
                if (PrepareListExport (sourceItem.ParentList) && PrepareListItemExport (sourceItem, 1d))
                {
                   
                    // If BeginListItemExport returns false, nothing is written and no flag is set,
                    // so the finally block neither tracks nor counts this item.
                    if (BeginListItemExport (sourceItem, destinationFolder, innerProcessIndex, doesListCreatedByXPlica))
                    { 
                        try
                        {
                            // Set the flag to true to track the item count.
                            bIgnored  = true;

                            // Switches the source item to the raw data accelerator before any
                            // metadata or version is read.
                            sourceItem.UseRawDataAccelerator ();

                            // The item is counted in _totalFiles as soon as its export has begun,
                            // whether or not any version is later written.
                            _totalFiles++;

                            // Resets the shared action fields that the tracking calls in the
                            // finally block report, so values from the previous item do not leak
                            // into this record.
                            _actionStatusIndex = 0;
                            _actionName = "ListItem Import";
                            _actionSource = sourceItem.Url;
                            _actionSourceBaseURL = sourceItem.SourceSite.Url;
                            _actionSourceItemName = GetItemName (sourceItem);

                            _actionDestination = destinationFolder.Url;
                            _actionDestinationBaseURL = destinationFolder.Url;

                            _actionSorceItemID = sourceItem.ID.ToString();                            

                            _actionResult = 0;
                            _actionRemarks = "";
                            _actionMetadataRemarks = "";
                            _actionStatus = "";

                            _actionFileSize = string.Empty;
                            _actionSourceFileVersion = string.Empty;
                            _actionDestinationFileVersion = string.Empty;
                            _actionTime = DateTime.Now;

                            // Older versions are walked only when the mode is anything other than
                            // LatestVersion and the source site is SharePoint 2007 or later;
                            // otherwise the item goes straight to the current version step.
                            if (
                                (_taskSettings.FileOptions.VersionType != FileOptions.ExportVersionType.LatestVersion) &&
                                (sourceItem.ParentList.SourceWeb.SourceSiteCollection.SourceSite.SPVersion.Version >=
                                 SPVersionFamily.SP2007))
                            {
                                

                                // The version collection is disposed when the loop ends, including
                                // when it breaks early.
                                using (XPlicaSPFileVersionCollection allFileVersions = sourceItem.GetAllFileVersions())
                                {
                                    int expVersionNumber = allFileVersions.Count;

                                    if (_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.LastNVersions)
                                    {
                                        // In LastNVersions mode the starting position is count - N
                                        // + 1, and it is decremented before each CanExportFile
                                        // call. Example: 10 versions with N = 3 start at 8, so the
                                        // loop passes 7, 6, 5 and so on, down to -2 for the tenth
                                        // version.
                                        expVersionNumber = (expVersionNumber - _taskSettings.FileOptions.VersionNRange) + 1;
                                    }


                                    foreach (XPlicaSPFileVersion fileVersion in allFileVersions)
                                    {
                                        try
                                        {
                                            // Stops walking versions when the runner can no longer
                                            // proceed; the current version step checks CanProceed
                                            // again.
                                            if (!(CanProceed))
                                            {
                                                break;
                                            }

                                            // Stop migration if file import got failed even once.
                                            if (_isFileImportFailed)
                                            {
                                                break;
                                            }

                                            // Each version gets a fresh action record, with
                                            // _actionSourceFileVersion set to this version's ID so
                                            // a tracked failure names it.
                                            _actionStatusIndex = 0;

                                            _actionResult = 0;
                                            _actionRemarks = "";
                                            _actionMetadataRemarks = "";
                                            _actionStatus = "";
                                            _actionFileSize = string.Empty;
                                            _actionInfo = string.Empty;
                                            _actionSourceFileVersion = fileVersion.VersionID.ToString();
                                            _actionDestinationFileVersion = string.Empty;
                                            _actionTime = DateTime.Now;

                                            _isMajorVersion = false;
                                            _isLatestVersion = false;

                                            bIgnoredUpdate = false;


                                            // When another version may not be migrated, the loop
                                            // records a -10 result, counts a list error and stops.
                                            // The remarks about disabled versioning are set only
                                            // when the destination list is neither a migratable
                                            // list type nor a modern pages library. The finally
                                            // clause below tracks this version because
                                            // bIgnoredUpdate is set.
                                            if (!CanAllowToMigrateVersions(currentVersion))
                                            {
                                                if (!_destinationList.IsMigratableListType() && !_destinationList.IsModernPagesLibrary())
                                                {
                                                    _actionRemarks = "We are unable to import Document versions. Versioning option may not be enabled in destination List settings. Kindly verify the Destination List setting.";
                                                    _actionStatus = "Destination Versioning is not Enabled";
                                                }

                                                _actionResult = -10;

                                                bIgnoredUpdate = true;

                                                _entryListErrors++;

                                                break;
                                            }

                                            if (_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.LastNVersions)
                                            {
                                                expVersionNumber--;
                                            }

                                            // A version in a mode other than these five is
                                            // skipped, and nothing is tracked for it.
                                            if (((_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.AllVersions) ||
                                                (_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.LastNDaysVersions)
                                                || (_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.LastNVersions)) ||
                                                ((_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.SpecificVersions) ||
                                                (_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.NewVersions)))
                                            {
                                                // CanExportFile decides per version from its
                                                // position, ID and label; a rejected version is
                                                // skipped without tracking.
                                                if (CanExportFile(expVersionNumber, fileVersion.VersionID, fileVersion.VersionLabel))
                                                {
                                                    _actionSourceFileVersion = fileVersion.VersionID.ToString();
                                                    _actionFileSize = _fileSize.ToString();

                                                    // The version and size counters are updated before
                                                    // WriteListItem runs, whatever it returns. The size
                                                    // uses _fileSize as it stands after CanExportFile.
                                                    _totalFileVersions++;
                                                    _totalSize += _fileSize;

                                                    // Version metadata is passed both as the field
                                                    // source and as the values, with false as the last
                                                    // argument. The current-version calls below instead
                                                    // pass the item's taxonomy field names and true.
                                                    FetchMetadata(_sourceList, fileVersion.Metadata, fileVersion.Metadata, false);

                                                    // _targetItem is passed by ref, so WriteListItem can
                                                    // replace it, and later versions and the current
                                                    // version are written against whatever item it
                                                    // leaves there.
                                                    bContinue = WriteListItem (destinationFolder, fileVersion, ref _targetItem);




                                                    // currentVersion rises and bIgnored is cleared
                                                    // whether or not the write succeeded; bContinue
                                                    // keeps the actual result.
                                                    currentVersion++;
                                                    // Set the flag to false to verify the version count to avoid to increment again.
                                                    bIgnored = false;
                                                }

                                            }


                                        }
                                        catch (Exception exception)
                                        {
                                            // A failure on one version is logged and tracked in
                                            // the finally clause below, and the loop continues
                                            // with the next version.
                                            bIgnoredUpdate = true;
                                            _actionResult = -7;
                                            _actionRemarks = exception.Message;
                                            _actionStatus = "Error";
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog (XPlicaConstants.UnExpectedErrorLog, XplicaMsgCodes.GetMessage ("ERR895"), exception.Message);
                                        }
                                        finally
                                        {
                                            if (bIgnoredUpdate)
                                            {
                                                TrackImportProcess ();
                                            }
                                        }
                                    }
                                }
                            }

                            // The action record is reset again before the current version step, so
                            // values left by the last historical version do not carry over.
                            _actionStatusIndex = 0;

                            _actionResult = 0;
                            _actionRemarks = "";
                            _actionMetadataRemarks = "";
                            _actionStatus = "";
                            _actionFileSize = string.Empty;
                            _actionInfo = string.Empty;
                            _actionSourceFileVersion = string.Empty;
                            _actionDestinationFileVersion = string.Empty;
                            _actionTime = DateTime.Now;

                            _isMajorVersion = false;
                            _isLatestVersion = false;

                            bIgnoredUpdate = false;

                            // The current version is reported with the item's own VersionID.
                            _actionSourceFileVersion = sourceItem.VersionID.ToString();


                            // LatestVersion is included here, so each mode tested reaches the
                            // current version step whether or not the loop above ran.
                            if (((_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.LatestVersion) ||
                                (_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.AllVersions)
                                || (_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.LastNDaysVersions)
                                || (_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.LastNVersions) ||
                                (_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.SpecificVersions) ||
                                 (_taskSettings.FileOptions.VersionType == FileOptions.ExportVersionType.NewVersions)))
                            {
                                // The current version is checked with -1 in place of the counted
                                // position used inside the loop.
                                if (CanExportFile(-1,sourceItem.VersionID, sourceItem.VersionLabel))
                                {
                                    try
                                    {
                                        // Writing the current version also needs a runner able to
                                        // proceed, no earlier file import failure, and
                                        // CanAllowToMigrateVersions accepting currentVersion.
                                        // Otherwise the else-if branch below records why it was
                                        // not written.
                                        if (CanProceed && !_isFileImportFailed && CanAllowToMigrateVersions(currentVersion))
                                        {
                                            _totalSize += _fileSize;
                                            // Marks this record as the current version for the
                                            // write that follows.
                                            _isLatestVersion = true;

                                            // FeatureId = 544 for Publishing related content "Newsfeed" from Active Features
                                            if (_sourceList.FeatureIds == 544)
                                            {
                                                try
                                                {
                                                    // ItemType 
                                                    // Post = 1
                                                    // Reply = 2 
                                                    if (string.Equals(sourceItem.Metadata["ItemType"].ToString(), "1", StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        try
                                                        {
                                                            //Insert post first and then Get feedid to save it as current Post.
                                                            int itemLevel = 0;

                                                            // Get FeedId from migrated data
                                                            _feedId = _sourceList.GetPostNoteData(sourceItem, _destinationList);
                                                            // The feed ID is split on dots, and its
                                                            // second-to-last part becomes the destination item
                                                            // ID. Example: for an ID shaped like a.12.b,
                                                            // feedItemId is 12, the post is added as item 12
                                                            // under the news feed path, and _feedReplyId starts
                                                            // at 12. A non-numeric part makes int.Parse throw,
                                                            // which the catch below turns into a failed post.
                                                            string[] feedidarr = _feedId.Split('.');
                                                            int feedItemId = int.Parse(feedidarr[feedidarr.Length - 2]);
                                                            _feedReplyId = feedItemId;
                                                            XPlicaSPListItem feedItem = _destinationList.AddListItem(string.Empty, "/" + _destinationList.ListPath + _newsFeedRelativeURL, feedItemId);


                                                            // We add this url to use:if itemlevel more than 1 means its a 'Reply' else its a 'Post' inside PostChildItem(). 
                                                            if (sourceItem.Metadata["ReplyCount"] != null)
                                                            {
                                                                // itemLevel stays 0 when ReplyCount has no value,
                                                                // and then no child handler runs.
                                                                itemLevel = Convert.ToInt32(sourceItem.Metadata["ReplyCount"]);
                                                            }

                                                                GenericRequestHandler<ItemExportHandler> psitExport;

                                                                if (itemLevel > 0)
                                                                {
                                                                    // When the post has replies, an ItemExportHandler
                                                                    // request is run through the source request manager
                                                                    // as a web service request before the post itself is
                                                                    // written. The request carries the news feed folder,
                                                                    // its relative URL, the destination folder and the
                                                                    // item ID.
                                                                    psitExport = new GenericRequestHandler<ItemExportHandler>(this,
_newsFeedFolder, _newsFeedRelativeURL, destinationFolder, innerProcessIndex, doesListCreatedByXPlica, sourceItem.ID.ToString()

                                                                    );

                                                                    _sourceRequestManager.Invoke(
                                                                        RequestType.WebService,
                                                                        psitExport, false, "");

                                                                    // To reset for the new child list
                                                                    _feedId = ""; 
                                                                    _feedReplyId = -1;
                                                                }
                                                            // _targetItem is set before and after WriteListItem
                                                            // because feedItem is passed by ref and may be
                                                            // replaced. Afterwards _targetItem matches the item
                                                            // that was written.
                                                            _targetItem = feedItem;
                                                            FetchMetadata(_sourceList, sourceItem.TaxonomyFieldNames, sourceItem.Metadata, true);

                                                            bContinue = WriteListItem(destinationFolder, sourceItem, ref feedItem);

                                                            _targetItem = feedItem;

                                                            // Attachments follow only a successful write, and
                                                            // only when the destination list's ItemCount is not
                                                            // 1.
                                                            if (bContinue && _destinationList.ItemCount != 1)
                                                            {
                                                                MigrateAttachments(sourceItem);
                                                            }
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            // A failed post is logged, its remarks are cleared
                                                            // and bContinue is set to false, so the shared
                                                            // outcome handling below marks the item as an error.
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                                           XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage("ERR891"), "While creating post", ex.Message);
                                                            _actionRemarks = "";
                                                            bContinue = false;
                                                        }

                                                    }
                                                    else
                                                    {
                                                        // To insert Threaded comments.
                                                        try
                                                        {
                                                            // -1 to act as new list item and store RelatedItems id.
                                                            // *** Note: this method will insert new child list item in where ID is '-1' if we didn't find the related item .
                                                            _sourceList.PostChildItem(sourceItem, _destinationList, _feedId);
                                                            // Each reply takes the next ID after the last one
                                                            // used. With a post at 12, replies become 13, 14 and
                                                            // so on. PostChildItem runs first with the current
                                                            // _feedId.
                                                            _feedReplyId++;
                                                            XPlicaSPListItem feedreplyItem = _destinationList.AddListItem(string.Empty, "/" + _destinationList.ListPath + _newsFeedRelativeURL, _feedReplyId);
                                                            _targetItem = feedreplyItem;
                                                            FetchMetadata(_sourceList, sourceItem.TaxonomyFieldNames, sourceItem.Metadata, true);
                                                            bContinue = WriteListItem(destinationFolder, sourceItem, ref feedreplyItem);

                                                            _targetItem = feedreplyItem;

                                                            if (bContinue && _destinationList.ItemCount != 1)
                                                            {
                                                                MigrateAttachments(sourceItem);
                                                            }


                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                                           XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage("ERR891"), "While creating post reply", ex.Message);
                                                            _actionRemarks = "";
                                                            bContinue = false;
                                                        }

                                                    }
                                                    
                                                    // Shared outcome for posts and replies. Success
                                                    // clears bIgnored and counts a completed item.
                                                    // Failure sets the error index, result and status,
                                                    // counts an item error and requests tracking.
                                                    if (bContinue)
                                                    {
                                                        bIgnored = false;
                                                        _entryItemCompleted++;
                                                    }
                                                    else
                                                    {
                                                        bContinue = false;
                                                        bIgnoredUpdate = true;
                                                        bIgnored = false;

                                                        _actionStatusIndex = -5;
                                                        _actionResult = -7;
                                                        _actionStatus = "Error";

                                                        _entryItemErrors++;
                                                    }
                                                }
                                                catch (Exception commentEx)
                                                {
                                                    // An exception outside the inner handlers, such as
                                                    // one while reading ItemType, is only logged. The
                                                    // flags keep their earlier values, so an item with
                                                    // nothing written is then counted as ignored in the
                                                    // finally block.
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                                           XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage("ERR891"), "While migrating news feed", commentEx.Message);
                                                }

                                            }
                                            else {

                                                // Ordinary items load metadata with the taxonomy
                                                // field names and true, then write through
                                                // _targetItem by ref.
                                                FetchMetadata(_sourceList, sourceItem.TaxonomyFieldNames, sourceItem.Metadata, true);


                                                bContinue = WriteListItem(destinationFolder, sourceItem, ref _targetItem);

                                                // Two log lines with the version label follow each
                                                // write, whatever its result.
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage("ERR893"), sourceItem.VersionLabel.ToString());
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage("ERR894"), sourceItem.VersionLabel.ToString());

                                                // bIgnored is cleared even if the write failed;
                                                // bContinue alone then decides whether the item
                                                // counts as imported.
                                                bIgnored = false;
                                            

                                            // The statistics call in the finally block receives
                                            // _currentFileSize, which this path sets to 0.
                                            _currentFileSize = 0;

                                            // Same attachment condition as for news feed items.
                                            if (bContinue && _destinationList.ItemCount != 1)
                                            {
                                                MigrateAttachments(sourceItem);
                                            }
                                        }
                                        }
                                        else  if (!bCounterFix)
                                        {
                                            // Without an earlier file import failure, the record
                                            // gets the -10 result. It also gets the versioning
                                            // remarks when the list is neither a migratable type
                                            // nor a modern pages library. Either way the record is
                                            // tracked.
                                            if (!_isFileImportFailed)
                                            {
                                                bCounterFix = true;

                                                if (!_destinationList.IsMigratableListType() && !_destinationList.IsModernPagesLibrary())
                                                {
                                                    _actionRemarks = "We are unable to import Document versions. Versioning option may not be enabled in destination Document library settings. Kindly verify the Destination Document library setting.";
                                                    _actionStatus = "Destination Versioning is not Enabled";
                                                }

                                                _actionResult = -10;
                                            }

                                            bIgnoredUpdate = true;
                                        }
                                    }
                                    catch (Exception exception)
                                    {
                                        // Failures while writing the current version are logged
                                        // and tracked. bIgnored is cleared so the item is not also
                                        // counted as ignored.
                                        bContinue = false;
                                        bIgnoredUpdate = true;
                                        bIgnored = false;
                                        _actionResult = -7;
                                        _actionRemarks = exception.Message;
                                        _actionStatus = "Error";
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog (XPlicaConstants.UnExpectedErrorLog, XplicaMsgCodes.GetMessage ("ERR895"), exception.Message);
                                    }
                                }
                            }

                        }
                        catch (Exception exception)
                        {
                            // Catches failures after BeginListItemExport that the inner handlers
                            // did not catch, and counts an item error.
                            bContinue = false;
                            bIgnoredUpdate = true;
                            _actionResult = -7;
                            _actionRemarks = exception.Message;
                            _actionStatus = "Error";
                            _entryItemErrors++;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog (XPlicaConstants.UnExpectedErrorLog, XplicaMsgCodes.GetMessage ("ERR894"), exception.Message);
                        }
                    }
                }
                else
                {
                    // Preparation failed, so the item is counted as ignored and tracked. An
                    // internal rule error gives a Skipped record with that text. Otherwise an
                    // empty status becomes Ignored, and a status already set before this point is
                    // kept.
                    bIgnoredUpdate = true;
                    _filesIgnored++;

                    // If any items not prepared due to internal rule failures are identified.
                    if(!string.IsNullOrEmpty(_prepareInternalRuleError))
                    {
                        // Set flag to false to stop tracking the status as error
                        bIgnored = false;

                        _actionResult = 2;
                        _actionStatus = "Skipped";
                        _actionRemarks = _prepareInternalRuleError;
                    }
                    else if (string.IsNullOrEmpty(_actionStatus))
                    {
                        // Set flag to false to stop tracking the status as error
                        bIgnored = false;
                        _actionStatus = "Ignored";
                        _actionResult = 2;
                    }

                    
                }
            }
            catch (Exception exception)
            {
                // Failures in initialization, preparation or the begin step are recorded with
                // status index -5 and counted as item errors.
                bContinue = false;
                bIgnoredUpdate = true;
                _actionStatusIndex = -5;
                _actionResult = -7;
                _actionRemarks = exception.Message;
                _actionStatus = "Error";
                _entryItemErrors++;
                ErrorLog.ActiveErrorLogWriter.WriteToLog (XPlicaConstants.UnExpectedErrorLog, XplicaMsgCodes.GetMessage ("ERR894"), exception.Message);
            }
            finally
            {
                // bIgnored still true means the export began but neither a version nor the current
                // item reached a write. The item is then counted as ignored, with a message that
                // depends on whether the source is a modern pages library. Nothing is counted when
                // the runner cannot proceed.
                if(bIgnored && CanProceed)
                {
                    bIgnoredUpdate = true;
                    _filesIgnored++;

                    if(_sourceList.IsModernPagesLibrary ())
                    {
                        _actionStatus = "Modern page will be migrated after Page Import.";
                    }
                    else
                    {
                        _actionStatus = "Ignored as document was empty without any version.";
                    }
                }

                // An item counts as imported only when the last write returned true and bIgnored
                // was cleared. It is then added to the imported items, and one file is added to
                // the product statistics, which are saved at once.
                if (!bIgnored && bContinue)
                {
                    AddImportedItems(sourceItem.Url,
                    _actionTime, _taskHistoryPath, sourceItem.VersionID.ToString());

                    ProductStatisticsManager.CreateInstance ();
                    ProductStatisticsManager.IncrementFileCount (_taskName, _taskType, _currentFileSize, 0, _taskSettings.CreatedOn);
                    ProductStatisticsManager.Save ();
                }

                // This tracks the item-level record once per call, separately from the per-version
                // tracking inside the loop.
                if (bIgnoredUpdate)
                {
                    TrackImportProcess ();
                }

                // The UI is updated for every item, whatever the outcome.
                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                if(_isFileImportFailed)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaConstants.FilterProcessErrorLog, XplicaMsgCodes.GetMessage("ERR894"), sourceItem.Url, "Source file import is failed");
                }

                // _targetItem is cleared so the next item does not write into this item's
                // destination.
                if(_targetItem != null)
                {
                    _targetItem = null;
                }
            }
        }

        #endregion List Item Export Methods

        #region Helper Methods

        /// <summary>
        /// Copies welcome page, shared navigation, tree view and quick launch settings from a
        /// source web to a target web through one site collection context. Each setting is sent by
        /// its own ExecuteQuery in its own try block, so a failure is logged and the remaining
        /// settings are still applied.
        /// </summary>
        void SetHomePageAndGlobalNavigation (XPlicaSPWeb sourceWeb, XPlicaSPWeb targetWeb)
        {
            // The context is opened only when a welcome page URL is set, tree view or quick launch
            // is known, or the source is SharePoint 2007. An empty welcome page URL alone does not
            // open it.
            if (!string.IsNullOrEmpty (sourceWeb.WelcomePageUrl) || sourceWeb.TreeViewEnabled != null || sourceWeb.QuickLaunchEnabled != null || sourceWeb.SourceSiteCollection.SourceSite.SPVersion.Version == SPVersionFamily.SP2007)
            {
                using (ClientContext targetContext = targetWeb.RequestManager.GetSiteCollectionContext (targetWeb.SiteUrl))
                {
                    // Welcome page URLs are applied only for sources other than SharePoint 2007.
                    if (!(string.IsNullOrEmpty(sourceWeb.WelcomePageUrl))
                        && (sourceWeb.SourceSiteCollection.SourceSite.SPVersion.Version != SPVersionFamily.SP2007))
                    {
                        // Without a folder URL, the source welcome page is copied unchanged. For
                        // SitePages URLs, the path is rebuilt from the matching destination
                        // folder.
                        if (string.IsNullOrEmpty(sourceWeb.FolderUrl))
                        {
                            targetContext.Web.RootFolder.WelcomePage = sourceWeb.WelcomePageUrl;
                        }
                        else if (sourceWeb.WelcomePageUrl.Contains("SitePages"))
                        {
                            XPlicaSPFolder homeFolder = targetWeb.GetFolder(sourceWeb.FolderUrl);

                            if (homeFolder != null)
                            {
                                // Example: a destination folder URL /sites/a/SitePages and a
                                // welcome page x/SitePages/Home.aspx give the part before the last
                                // SitePages (/sites/a/) joined with the part from the first
                                // SitePages, so /sites/a/SitePages/Home.aspx. If SitePages is not
                                // in the folder URL, the whole folder URL is used as the prefix.
                                int sitePagesIndex = homeFolder.Url.LastIndexOf(("SitePages"));
                                string homePageURL = sitePagesIndex >= 0 ? homeFolder.Url.Substring(0, sitePagesIndex) : homeFolder.Url;
                                targetContext.Web.RootFolder.WelcomePage = homePageURL + sourceWeb.WelcomePageUrl.Substring(sourceWeb.WelcomePageUrl.IndexOf(("SitePages")));
                            }
                            else
                            {
                                // When the folder is missing, no welcome page is set, but the root
                                // folder update below still runs.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage("ERR869"), sourceWeb.FolderUrl + " Folder not found in destination.");
                            }
                        }
                        else
                        {                            
                            targetContext.Web.RootFolder.WelcomePage = sourceWeb.WelcomePageUrl;
                        }
                        
                         

                        try
                        {
                            // Update queues the root folder change and ExecuteQuery sends it.
                            targetContext.Web.RootFolder.Update();
                            targetContext.ExecuteQuery();

                        }
                        catch (Exception e)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage("ERR869"), "Exception in Welcome page url settings : ", e.Message);
                        }
                    }
                    // An explicitly empty, non-null source welcome page clears the target's
                    // welcome page; null leaves it untouched.
                    if ((sourceWeb.WelcomePageUrl != null && sourceWeb.WelcomePageUrl == string.Empty) && (sourceWeb.SourceSiteCollection.SourceSite.SPVersion.Version != SPVersionFamily.SP2007))
                    {
                        targetContext.Web.RootFolder.WelcomePage = string.Empty;

                        try
                        {
                            targetContext.Web.RootFolder.Update();
                            targetContext.ExecuteQuery();

                        }
                        catch (Exception e)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage("ERR869"), "Exception in Welcome page url settings : ", e.Message);
                        }
                    }

                    // Shared navigation, tree view and quick launch are only switched on, never
                    // off. Each needs the source true and the target false, so a null on either
                    // side skips it.
                    if (sourceWeb.UseSharedNavigation == true && targetWeb.UseSharedNavigation == false)
                    {
                        targetContext.Web.Navigation.UseShared = true;

                        try
                        {
                            targetContext.ExecuteQuery();
                        }
                        catch (Exception exception)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog (XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage ("ERR869"), "Exception in Welcome page url settings : ", exception.Message);
                        }
                    }
                    if (sourceWeb.TreeViewEnabled == true && targetWeb.TreeViewEnabled == false)
                    {
                        try
                        {
                            targetContext.Web.TreeViewEnabled = true;
                            targetContext.ExecuteQuery ();
                        }
                        catch (Exception exception)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog (XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage ("ERR869"), "Exception in Tree view settings : ", exception.Message);
                        }
                    }
                    if (sourceWeb.QuickLaunchEnabled == true && targetWeb.QuickLaunchEnabled == false)
                    {
                        try
                        {
                            targetContext.Web.QuickLaunchEnabled = true;
                            targetContext.ExecuteQuery ();
                        }
                        catch (Exception exception)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog (XPlicaConstants.ExportingErrorLog, XplicaMsgCodes.GetMessage ("ERR869"), "Exception in Quick Launch settings: ", exception.Message);
                        }
                    }
                }
            }//END: Site Welcome Page and Global Navigation setting
        }


        /// <summary>
        /// Removes every base permission from the destination role definition named roleName and
        /// returns whether this succeeded. Destinations older than SharePoint 2010 return true with
        /// no change.
        /// </summary>
        public bool ClearBasePermissions (string roleName)
        {
            if (_destinationWeb.SourceSiteCollection.SourceSite.SPVersion.Version < SPVersionFamily.SP2010)
            {
                return true;
            }
            bool isOk = false;
            try
            {
                // Makes the destination request manager's SP objects visible before the site
                // collection context is opened.
                _destinationWeb.RequestManager.SetSPObjectVisible (true);
                using (ClientContext clientContext = _destinationRequestManager.GetSiteCollectionContext (_destinationWeb.SiteUrl))
                {
                    // The first ExecuteQuery loads the role definition's current base permissions,
                    // which CSOM requires before they can be read and changed. The second sends
                    // the cleared set back after Update.
                    clientContext.Load (clientContext.Web);
                    clientContext.Load (clientContext.Web.RoleDefinitions);
                    RoleDefinition roleDefinition =  clientContext.Web.RoleDefinitions.GetByName(roleName);
                    clientContext.Load (roleDefinition, d => d.BasePermissions);
                    clientContext.ExecuteQuery();
                    BasePermissions basePermissions = roleDefinition.BasePermissions;
                    basePermissions.ClearAll();
                    roleDefinition.BasePermissions = basePermissions;
                    roleDefinition.Update();
                    clientContext.ExecuteQuery();
                }
                isOk = true;
            }
            catch(Exception ex)
            {
                // Any failure, such as a role name that GetByName cannot find, is logged and
                // returns false.
                isOk = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog (XPlicaConstants.ExportingErrorLog, "Exception in ClearBasePermissions : ", ex.Message);
            }
            return isOk;
        }

       
    }
}
#endregion Helper Methods
