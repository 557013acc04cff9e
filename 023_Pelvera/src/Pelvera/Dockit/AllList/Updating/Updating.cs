/*
 * Runs an updating task and sends each folder, list item or file to the processor that matches the
 * requested action. RunTask loads the task settings and copies the batch file, the metadata file
 * and any mapping-template files into tempPath. It then calls ActionProcessingForAllItems and
 * turns the final alltaskresult into a RunTaskResult. The dispatch methods share instance state
 * with the rest of the partial class: canProcess, sourceUrl, counters and progress. Each outcome
 * is written by setting statusCode, status and statusDetails together and then calling
 * UpdateItemStatus. CreateItem adds an item and runs it through ValidateItem, whose metadata-rule
 * check decides whether the item goes on or is reported as skipped.
 */
namespace Pelvera.DocKIT.AllList.Updating
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Text.RegularExpressions;
    using Pelvera.DocKIT.AllList.Updating.Model;
    using Pelvera.DocKIT.Controls;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.Windows.Application.Security;

    public partial class Updating : TaskBase, ITaskRunner
    {
        #region [Methods]

        #region [private]

        /// <summary>
        /// Makes sure every segment of the given folder's path exists under the root web, creating
        /// missing segments one level at a time. It acts only when folder is non-null and does not
        /// yet exist, and returns true untouched otherwise. Because folder is passed by ref, the
        /// caller gets back the deepest segment reached, also after a failure. A false result means
        /// a segment could not be found or created, or an exception was logged.
        /// </summary>
        private bool SetCurrentFolder(ref SPFolder folder)
        {
            bool process = true;
            string currentFolderPath = string.Empty;
            string processedPath = string.Empty;
            // The root web's relative URL serves two purposes: it is stripped from the folder
            // path, and it is the base from which the path is rebuilt segment by segment.
            string destinationSite = currentSite.GetRootWeb().RelativeUrl;

            try
            {
                if ((folder != null) && !folder.Exists())
                {
                    processedPath = folder.RelativeUrl;

                    // Collapses doubled separators and drops one leading separator, so that the
                    // prefix removal below compares the two paths in the same form.
                    processedPath = processedPath.Replace(Constants.DoubleBackSlash, Constants.BackSlash);
                    if (processedPath.StartsWith(Constants.BackSlash))
                    {
                        processedPath = processedPath.Substring(1);
                    }

                    if (destinationSite.StartsWith(Constants.BackSlash))
                    {
                        destinationSite = destinationSite.Substring(1);
                    }

                    // Regex.Escape makes the site path match literally, and IgnoreCase removes it
                    // whatever its casing. Any occurrence is removed, not only a leading one. For
                    // example, a remainder of "/Docs/x" splits on '/' into "", "Docs" and "x", and
                    // the empty first element is skipped inside the loop.
                    string relativePath = Regex.Replace(processedPath, Regex.Escape(destinationSite), string.Empty, RegexOptions.IgnoreCase);
                    string[] subTreePath = relativePath.Trim().Split('/');

                    // Rebuilding starts from the site path, so each GetFolder call receives a path
                    // one level deeper than the one before.
                    processedPath = destinationSite;
                    // The loop tests process, so the first segment that fails stops the walk and
                    // no deeper segment is attempted.
                    for (int index = 0; process && (index < subTreePath.Length); index++)
                    {
                        currentFolderPath = subTreePath[index].Trim();
                        if (!string.IsNullOrEmpty(currentFolderPath))
                        {
                            processedPath += Constants.BackSlash + currentFolderPath;

                            // folder is reassigned on every segment. After the loop it is the
                            // deepest folder reached, and that is what the caller sees through
                            // ref.
                            folder = currentSite.GetFolder(processedPath);

                            // A failure on one segment is logged and clears process. The loop
                            // then stops, and the method reports failure.
                            try
                            {
                                if (!folder.Exists())
                                {
                                    // A false result from Create stops the loop in the same way an
                                    // exception does, but nothing is logged.
                                    process = folder.Create();
                                }
                            }
                            catch (Exception exception)
                            {
                                process = false;

                                Logger.GetLog().WriteToLog(
                                    Constants.OperationProcessFolder,
                                    Constants.ProcessingError,
                                    exception.Message,
                                    processedPath);
                            }
                        }
                    }

                    // The current folder URL and activeFolder change only when every segment
                    // existed or was created.
                    if (process)
                    {
                        currentFolderUrl = folder.GetUrl();
                        activeFolder = folder;

                        // Processes the folder that was just ensured, using the rebuilt path as
                        // its source, a progress offset of 1.0, and the item-consider and expand
                        // flags both set, in the order UpdateSingleFolder also uses.
                        ProcessItem(folder, processedPath, true, 1.0, true);
                    }
                }
            }
            catch (Exception exception)
            {
                process = false;

                Logger.GetLog().WriteToLog(
                    Constants.OperationProcessFolder,
                    Constants.SetCurrentFolderProcessingError,
                    exception.Message,
                    processedPath);
            }

            return process;
        }

        /// <summary>
        /// Carries out one action on a folder, but only while canProcess is set. Every exception is
        /// logged here and not rethrown, so one bad folder does not stop the caller's loop.
        /// expandFlag and itemConsider are passed straight on to ProcessItem.
        /// </summary>
        private void UpdateSingleFolder(
            ItemActionOptions actionOptions,
            SPFolder currentFolder,
            bool expandFlag,
            bool itemConsider)
        {
            SPListItem item = null;

            try
            {
                if (canProcess)
                {
                    currentFolder.ResetStatus();

                    // isUpdateMode is only ever set here, never cleared, so it stays true for the
                    // rest of an update task.
                    if (taskType == Constants.TaskTypeUpdate)
                    {
                        isUpdateMode = true;
                    }

                    switch (actionOptions)
                    {
                        // Update and UpdateAll need the folder to exist. A missing folder gets
                        // statusCode -7 and the folder-not-found status and details, and the
                        // status is written at once.
                        case ItemActionOptions.Update:
                        case ItemActionOptions.UpdateAll:
                            if (currentFolder.Exists())
                            {
                                ProcessItem(currentFolder, sourceUrl, itemConsider, 1.0, expandFlag);
                            }
                            else
                            {
                                statusCode = -7;
                                status = Constants.FolderNotFoundStatus;
                                statusDetails = Constants.FolderNotFoundMessage;
                                Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessError, Constants.FolderNotFoundMessage);
                                UpdateItemStatus();
                            }

                            break;
                        // Delete goes to ProcessItem without the existence check that the update
                        // actions make.
                        case ItemActionOptions.Delete:
                            ProcessItem(currentFolder, sourceUrl, itemConsider, 1.0, expandFlag);
                            break;
                        case ItemActionOptions.CreateNew:
                            // item is still null here, and CreateItem replaces it with a new item
                            // added to currentFolder.
                            CreateItem(item, currentFolder);
                            break;
                        case ItemActionOptions.UpdateOrCreate:
                            if (currentFolder.Exists())
                            {
                                ProcessItem(currentFolder, sourceUrl, itemConsider, 1.0, expandFlag);
                            }
                            else
                            {
                                CreateItem(item, currentFolder);
                            }

                            break;
                        // DeleteAll counts the folder in allItemsDeleted before deleting its
                        // contents. A missing folder is skipped without any status being written.
                        case ItemActionOptions.DeleteAll:
                            if (currentFolder.Exists())
                            {
                                allItemsDeleted++;

                                DeleteAllItems(currentFolder);
                            }

                            break;
                        // None is reported as an invalid action built from currentActionText. Any
                        // value not listed falls to default and does nothing.
                        case ItemActionOptions.None:
                            statusCode = -7;
                            status = Constants.InvalidActionStatus;
                            statusDetails = Constants.InvalidActionPrefix + currentActionText + Constants.InvalidActionSuffix;
                            Logger.GetLog().WriteToLog(
                                Constants.OperationProcessFolder,
                                Constants.ProcessError,
                                Constants.InvalidActionPrefix + currentActionText + Constants.InvalidActionLogSuffix);
                            UpdateItemStatus();
                            break;
                        default:
                            break;
                    }
                }
            }
            catch (Exception exception)
            {
                Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessError, exception.Message);
            }
        }

        /// <summary>
        /// When the reference option is off, the folder itself is dispatched through
        /// UpdateSingleFolder with expand off. When it is on, the folder is asked for the objects
        /// matched by referenceValues, and each one is sent to the file or folder dispatcher
        /// according to its own ObjectType. Without a referenceColumn the whole folder is reported
        /// as reference not found.
        /// </summary>
        private void UpdateFolderReferences(
            ItemActionOptions actionOptions,
            SPFolder currentFolder)
        {
            SPObjectCollection allRemoteObjects = null;
            SPFile destinationFolder = null;
            SPFolder destinationLibrary = null;

            try
            {
                if (itemInfo.Metadata.ReferenceOption)
                {
                    if (referenceColumn != null)
                    {
                        RemoteObjectType type = default(RemoteObjectType);
                        // type is passed by ref to the lookup, but inside the loop it is
                        // overwritten with each reference's own ObjectType before it is tested.
                        List<SPFolder.ReferencedObject> destinationObject =
                            currentFolder.GetReferencedObjects(allRemoteObjects, referenceValues, ref type);

                        foreach (SPFolder.ReferencedObject item in destinationObject)
                        {
                            object remoteObject = null;
                            // Each reference has its own try, so an exception on one is logged and
                            // the remaining references are still dispatched.
                            try
                            {
                                remoteObject = item.Value;
                                type = item.ObjectType;
                                if (type == RemoteObjectType.File)
                                {
                                    // The as casts give null when the value is not of the expected
                                    // type, and that null is what gets dispatched.
                                    destinationFolder = remoteObject as SPFile;
                                    UpdateSingleFile(actionOptions, destinationFolder);
                                }
                                else if (type == RemoteObjectType.Folder)
                                {
                                    destinationLibrary = remoteObject as SPFolder;
                                    UpdateSingleFolder(actionOptions, destinationLibrary, false, true);
                                }
                                else
                                {
                                    // A reference that is neither a file nor a folder writes an
                                    // invalid-reference status for that entry, and the loop goes
                                    // on.
                                    statusCode = -7;
                                    status = Constants.InvalidReferenceStatus;
                                    statusDetails = Constants.InvalidReferenceMessage;
                                    Logger.GetLog().WriteToLog(
                                        Constants.OperationProcessFolder,
                                        Constants.ProcessReferenceError,
                                        Constants.InvalidReferenceLogMessage);
                                    UpdateItemStatus();
                                }
                            }
                            catch (Exception exception)
                            {
                                Logger.GetLog().WriteToLog(
                                    Constants.OperationProcessFolder,
                                    Constants.ProcessReferenceItemError,
                                    exception.Message);
                            }
                        }
                    }
                    else
                    {
                        statusCode = -7;
                        status = Constants.ReferenceNotFoundStatus;
                        statusDetails = Constants.ReferenceNotFoundMessage;
                        Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessReferenceError, Constants.ReferenceNotFoundMessage);
                        UpdateItemStatus();
                    }
                }
                else
                {
                    UpdateSingleFolder(actionOptions, currentFolder, false, true);
                }
            }
            catch (Exception exception)
            {
                Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessReferenceError, exception.Message);
            }
            finally
            {
                // Runs after success or a logged exception alike, and disposes whichever file and
                // folder the locals hold at that point.
                if (destinationFolder != null)
                {
                    destinationFolder.Dispose();
                    destinationFolder = null;
                }

                if (destinationLibrary != null)
                {
                    destinationLibrary.Dispose();
                    destinationLibrary = null;
                }

                if (allRemoteObjects != null)
                {
                    allRemoteObjects = null;
                }
            }
        }

        /// <summary>
        /// Dispatches one referenced object whose type the caller has already resolved. Unlike
        /// UpdateFolderReferences, it does nothing at all when the reference option is off. A null
        /// object writes the reference-not-found status.
        /// </summary>
        private void UpdateReferencedObject(ItemActionOptions actionOptions, object currentFolder, RemoteObjectType type)
        {
            SPObjectCollection allRemoteObjects = null;
            SPFile destinationFolder = null;
            SPFolder destinationLibrary = null;

            try
            {
                if (itemInfo.Metadata.ReferenceOption)
                {
                    if (currentFolder != null)
                    {
                        if (type == RemoteObjectType.File)
                        {
                            destinationFolder = currentFolder as SPFile;
                            UpdateSingleFile(actionOptions, destinationFolder);
                        }
                        else if (type == RemoteObjectType.Folder)
                        {
                            destinationLibrary = currentFolder as SPFolder;
                            UpdateSingleFolder(actionOptions, destinationLibrary, false, true);
                        }
                        else
                        {
                            statusCode = -7;
                            status = Constants.InvalidReferenceStatus;
                            statusDetails = Constants.InvalidReferenceMessage;
                            Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessReferenceError, Constants.InvalidReferenceLogMessage);
                            UpdateItemStatus();
                        }
                    }
                    else
                    {
                        statusCode = -7;
                        status = Constants.ReferenceNotFoundStatus;
                        statusDetails = Constants.ReferenceNotFoundMessage;
                        Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessReferenceError, Constants.ReferenceNotFoundMessage);
                        UpdateItemStatus();
                    }
                }
            }
            catch (Exception exception)
            {
                Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessReferenceError, exception.Message);
            }
            finally
            {
                if (destinationFolder != null)
                {
                    destinationFolder.Dispose();
                    destinationFolder = null;
                }

                if (destinationLibrary != null)
                {
                    destinationLibrary.Dispose();
                    destinationLibrary = null;
                }

                if (allRemoteObjects != null)
                {
                    allRemoteObjects = null;
                }
            }
        }

        /// <summary>
        /// Carries out one action on a list item while canProcess is set, and logs any exception
        /// without rethrowing it. Update and UpdateAll process the item without checking that it
        /// exists. UpdateOrCreate creates a new item in the given item's parent folder when the
        /// item is missing. Overwrite, Delete and DeleteAttachments need an existing item and
        /// otherwise write the item-not-found status with code -702.
        /// </summary>
        private void UpdateSingleItem(ItemActionOptions actionOptions, SPListItem currentItem)
        {
            try
            {
                if (canProcess)
                {
                    switch (actionOptions)
                    {
                        case ItemActionOptions.Update:
                        case ItemActionOptions.UpdateAll:
                            ProcessListItem(currentItem, sourceUrl, 1.0);
                            break;
                        case ItemActionOptions.UpdateOrCreate:
                            if ((currentItem != null) && currentItem.Exists())
                            {
                                ProcessListItem(currentItem, sourceUrl, 1.0);
                            }
                            else
                            {
                                CreateItem(currentItem, currentItem.GetParentFolder());
                            }

                            break;
                        case ItemActionOptions.OverwriteItem:
                        case ItemActionOptions.Delete:
                        case ItemActionOptions.DeleteAttachments:
                            if ((currentItem != null) && currentItem.Exists())
                            {
                                ProcessListItem(currentItem, sourceUrl, 1.0);
                            }
                            else
                            {
                                statusCode = -702;
                                status = Constants.ItemNotFoundStatus;
                                statusDetails = Constants.ItemNotFoundMessage;
                                Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessItemError, Constants.ItemNotFoundMessage);
                                UpdateItemStatus();
                            }

                            break;
                        case ItemActionOptions.CreateNew:
                            // CreateNew always adds a fresh item to the given item's parent
                            // folder, whether or not the given item exists.
                            CreateItem(currentItem, currentItem.GetParentFolder());
                            break;
                        case ItemActionOptions.DeleteAll:
                            // DeleteAll counts the deletion in deletedItemCount before calling
                            // DeleteItem. It then writes the status, so each deleted item is
                            // reported on its own.
                            if (currentItem.Exists())
                            {
                                deletedItemCount++;

                                DeleteItem(currentItem);
                                UpdateItemStatus();
                            }
                            else
                            {
                                statusCode = -702;
                                status = Constants.ItemNotFoundStatus;
                                statusDetails = Constants.ItemNotFoundMessage;
                                Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessItemError, Constants.ItemNotFoundMessage);
                                UpdateItemStatus();
                            }

                            break;
                        // None is reported as an invalid item action. Unlisted actions fall to
                        // default and do nothing.
                        case ItemActionOptions.None:
                            statusCode = -7;
                            status = Constants.InvalidItemActionStatus;
                            statusDetails = Constants.InvalidActionPrefix + currentActionText + Constants.InvalidActionSuffix;
                            Logger.GetLog().WriteToLog(
                                Constants.OperationProcessFolder,
                                Constants.ProcessItemError,
                                Constants.InvalidActionPrefix + currentActionText + Constants.InvalidActionSuffix);
                            UpdateItemStatus();
                            break;
                        default:
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessItemError, e.Message);
            }
        }

        /// <summary>
        /// Carries out one action on a file while canProcess is set. Before ProcessFile runs,
        /// overwriteOption is set to false for CreateNew and to true for OverwriteVersion. All
        /// other actions leave overwriteOption as the previous call set it, because it is a shared
        /// field.
        /// </summary>
        private void UpdateSingleFile(ItemActionOptions actionOptions, SPFile currentFile)
        {
            try
            {
                if (canProcess)
                {
                    switch (actionOptions)
                    {
                        case ItemActionOptions.Update:
                        case ItemActionOptions.UpdateOrCreate:
                        case ItemActionOptions.UpdateAll:
                        case ItemActionOptions.Delete:
                            ProcessFile(currentFile, sourceUrl, 1.0);
                            break;
                        case ItemActionOptions.CreateNew:
                            overwriteOption = false;
                            ProcessFile(currentFile, sourceUrl, 1.0);
                            break;
                        case ItemActionOptions.OverwriteVersion:
                            overwriteOption = true;
                            ProcessFile(currentFile, sourceUrl, 1.0);
                            break;
                        case ItemActionOptions.DeleteAll:
                            // DeleteAll deletes only an existing file, counting it in
                            // deletedItemCount first. A missing file gets code -702 with the
                            // file-not-found details.
                            if (currentFile.Exists())
                            {
                                deletedItemCount++;

                                DeleteFile(currentFile);
                                UpdateItemStatus();
                            }
                            else
                            {
                                statusCode = -702;
                                status = Constants.ItemNotFoundStatus;
                                statusDetails = Constants.FileNotFoundMessage;
                                Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessFileError, Constants.FileNotFoundMessage);
                                UpdateItemStatus();
                            }

                            break;
                        case ItemActionOptions.None:
                            statusCode = -7;
                            status = Constants.InvalidFileActionStatus;
                            statusDetails = Constants.InvalidActionPrefix + currentActionText + Constants.InvalidFileActionSuffix;
                            Logger.GetLog().WriteToLog(
                                Constants.OperationProcessFolder,
                                Constants.ProcessFileError,
                                Constants.InvalidActionPrefix + currentActionText + Constants.InvalidActionSuffix);
                            UpdateItemStatus();
                            break;
                        default:
                            break;
                    }
                }
            }
            catch (Exception e)
            {
                Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.ProcessFileError, e.Message);
            }
        }

        /// <summary>
        /// Adds a new item to library and ignores whatever item was passed in. The new item then
        /// goes through ValidateItem and ProcessItem, its metadata is written, and for import tasks
        /// its attachments are added. Success sets code 1, counts the item in totalSuccessful and
        /// generates a report. Failure sets code -800. The outer finally writes the status exactly
        /// once, including when ValidateItem stops the item or AddItem throws.
        /// </summary>
        private void CreateItem(SPListItem item, SPFolder library)
        {
            bool exist = false;
            string columnMessage = string.Empty;
            try
            {
                // Marks the start time and the current operation so that status reporting for this
                // item measures from here.
                initialTime = DateTime.Now;
                currentOperation = Constants.StartCreate;

                item = library.AddItem();

                // When ValidateItem returns false, it has already set the skip or error status and
                // advanced progress, so the outer finally only writes that status.
                if (ValidateItem(item, library.GetUrl(), 1.0))
                {
                    try
                    {
                        if (item != null)
                        {
                            string currentItemSourceUrl = string.Empty;
                            string currentItemSourceLink = string.Empty;

                            item.ResetStatus();

                            // exist comes from ProcessItem and stays false when item is null. It
                            // alone decides whether the finally below reports success or failure.
                            exist = ProcessItem(item, out currentItemSourceUrl, out currentItemSourceLink);
                        }

                        item.ResetStatus();

                        currentItemUrl = item.GetUrl();

                        UpdateItemMetadata(item);

                        // A non-empty additionalStatus, which ValidateItem may extend from lookup
                        // results, replaces statusDetails instead of being appended.
                        if (!string.IsNullOrEmpty(additionalStatus))
                        {
                            statusDetails = additionalStatus;
                        }

                        // Attachments are added only for import tasks with the attachment option
                        // set. When the site does not support them, a note goes into statusDetails
                        // and the log, but the item can still count as created.
                        if (itemInfo.Metadata.AttachmentOption && taskType == Constants.TaskTypeImport)
                        {
                            if ((currentSite != null) && currentSite.SupportsAttachments())
                            {
                                AttachUpdatedAttachments(item);
                            }
                            else
                            {
                                statusDetails = Constants.AttachmentUpdatingNotSupported;
                                Logger.GetLog().WriteToLog(
                                    Constants.OperationProcessFolder,
                                    Constants.CreateError,
                                    Constants.AttachmentUpdatingNotSupported);
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        // Clears exist and keeps the message, so the finally below reports a
                        // failed create and appends the reason.
                        exist = false;
                        columnMessage = e.Message;

                        Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.CreateError, e.Message);
                    }
                    finally
                    {
                        // This finally runs after the inner try or its catch, so the create
                        // outcome is set once. The exception text is appended to the details only
                        // when one was caught.
                        if (!exist)
                        {
                            statusCode = -800;
                            status = Constants.CreateFailedStatus;
                            if (columnMessage != string.Empty)
                            {
                                statusDetails = AppendMessage(statusDetails, columnMessage);
                            }
                        }
                        else
                        {
                            // timeTaken holds the item's last-modified value as text, not an
                            // elapsed time.
                            timeTaken = item.GetLastModified().ToString();
                            statusCode = 1;
                            totalSuccessful++;

                            status = Constants.SuccessfullyCreated;

                            // statusCode was just set to 1, so the newline is added only when
                            // statusDetails holds text to show under the success status.
                            if (statusCode > 0 && statusDetails.Trim() != string.Empty)
                            {
                                status += Constants.NewLine;
                            }

                            ReportGenerator.GenerateReport();
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // This catch handles failures outside the inner try, such as in AddItem or
                // ValidateItem. It appends the message to the details but leaves statusCode and
                // status as they were.
                exist = false;
                columnMessage = e.Message;
                statusDetails = AppendMessage(statusDetails, columnMessage);
                Logger.GetLog().WriteToLog(Constants.OperationProcessFolder, Constants.CreateError, e.Message);
            }
            finally
            {
                UpdateItemStatus();
            }
        }

        /// <summary>
        /// Prepares the item's state and then decides currentItemCanBeUpdated from the metadata
        /// rule. It returns true when the item may go on to processing. When it returns false, the
        /// item's status is composed, any skipped-item entry is written, progress is advanced by
        /// progressOffset, and the item goes no further.
        /// </summary>
        private bool ValidateItem(SPListItem item, string path, double progressOffset)
        {
            initialTime = DateTime.Now;

            // Runs before anything else, so that values left by the previous item do not leak into
            // this one's checks.
            ResetItemState();

            currentItemUrl = item.GetUrl();

            ApplyActionSettingsToItem(item);

            // itemExists and timeTaken are filled here so that later steps and the status see the
            // item's current state.
            itemExists = item.Exists();
            if (itemExists)
            {
                timeTaken = item.GetLastModified().ToString();
            }

            // Columns are cleared and then processed, and page-level settings and modules are
            // applied, all before the rule is checked. The rule is therefore validated against the
            // values read for this item.
            ClearColumnValues();

            ProcessColumns(item, path);

            EvaluatePageLevelSettings();

            ProcessModules(item);

            // Starts as ErrorOccurred, so a rule that is present but invalid falls into the
            // rule-error branch below.
            MetadataRuleValidationResult ruleValidationResult = MetadataRuleValidationResult.ErrorOccurred;

            string messageText = string.Empty;
            if (metadataRulePresent)
            {
                if (isRuleValid)
                {
                    // A satisfied rule enables the item only when ImportIfRuleSatisfied is set on
                    // the matching settings. Otherwise currentItemCanBeUpdated keeps the value it
                    // had before.
                    ruleValidationResult = ValidateMetadataRule(out messageText);
                    if (ruleValidationResult == MetadataRuleValidationResult.Satisfied)
                    {
                        // The setting that matches the action, as in the not-satisfied branch,
                        // decides whether a satisfied rule enables the item.
                        if ((taskType == Constants.TaskTypeUpdate && actionOption == ItemActionOptions.Delete) ? itemInfo.DeleteRuleSettings.ImportIfRuleSatisfied : itemInfo.UpdateRuleSettings.ImportIfRuleSatisfied)
                        {
                            currentItemCanBeUpdated = true;
                        }
                    }
                    else if (ruleValidationResult == MetadataRuleValidationResult.NotSatisfied)
                    {
                        // A rule that is not satisfied enables the item when ImportIfRuleSatisfied
                        // is off, so that flag chooses between updating matches and updating
                        // non-matches. For example, an update task with Delete and the delete
                        // setting off deletes only items that fail the rule.
                        if (taskType == Constants.TaskTypeUpdate)
                        {
                            if (actionOption == ItemActionOptions.Delete)
                            {
                                if (!itemInfo.DeleteRuleSettings.ImportIfRuleSatisfied)
                                {
                                    currentItemCanBeUpdated = true;
                                }
                            }
                            else if (!itemInfo.UpdateRuleSettings.ImportIfRuleSatisfied)
                            {
                                currentItemCanBeUpdated = true;
                            }
                        }
                        else if (!itemInfo.UpdateRuleSettings.ImportIfRuleSatisfied)
                        {
                            currentItemCanBeUpdated = true;
                        }
                    }
                    else if (ruleValidationResult == MetadataRuleValidationResult.ErrorOccurred)
                    {
                        currentItemCanBeUpdated = false;
                    }
                }
                else
                {
                    // A rule that is present but invalid always blocks the item. The rule-error
                    // branch below then reports ruleErrorMessage.
                    currentItemCanBeUpdated = false;
                }
            }
            else
            {
                // Without a metadata rule, every item may be updated.
                currentItemCanBeUpdated = true;
            }

            if (!currentItemCanBeUpdated)
            {
                // A blocked item is reported in one of two ways. With a rule error it gets -704
                // and the rule's message. Otherwise it gets code 20 with a no-changes status and
                // is counted in totalItemsSkipped. The delete or the update wording is chosen by
                // the action.
                if (ruleValidationResult == MetadataRuleValidationResult.ErrorOccurred)
                {
                    statusCode = -704;
                    if (actionOption == ItemActionOptions.Delete || actionOption == ItemActionOptions.DeleteAll)
                    {
                        status = Constants.ItemDeleteSkippedRuleError;
                    }
                    else
                    {
                        status = Constants.ItemUpdateSkippedRuleError;
                    }

                    if (isRuleValid)
                    {
                        statusDetails = messageText;
                    }
                    else
                    {
                        statusDetails = ruleErrorMessage;
                    }
                }
                else
                {
                    statusCode = 20;
                    if (actionOption == ItemActionOptions.Delete || actionOption == ItemActionOptions.DeleteAll)
                    {
                        status = Constants.ItemDeleteSkippedNoChanges;
                    }
                    else
                    {
                        status = Constants.ItemUpdateSkippedNoChanges;
                    }

                    totalItemsSkipped++;
                }
            }

            // When skipped items are being collected, this item has no lookup match and metadata
            // is loaded, one of two messages is put in front of additionalStatus. A blocked,
            // imported or overwritten item gets the completed message, and any other item gets the
            // skipped message.
            if (isAggregatingSkippedItems && !isLookupMatched && (metadataContent != null))
            {
                if (!currentItemCanBeUpdated || itemOverwritten || itemImported)
                {
                    additionalStatus = AppendMessage(Constants.ItemCompletedSuccessfully, additionalStatus);
                }
                else
                {
                    additionalStatus = AppendMessage(Constants.ItemSkippedNoChanges, additionalStatus);
                }
            }

            // itemImported, itemOverwritten and attachmentsProcessed are not set in this method,
            // so they hold what the preparation steps above left. An empty status becomes code -10
            // with the no-metadata text; otherwise a separator is added before the note.
            if (itemImported)
            {
                if (status == "")
                {
                    statusCode = -10;
                    status = Constants.ItemImportedNoMetadata;
                }
                else
                {
                    status += Constants.ItemImportedSeparator;
                }

                if (taskType == Constants.TaskTypeImport)
                {
                    status += Constants.CreatedUsingTemplate;
                }
                else
                {
                    status += Constants.UpdatedUsingTemplate;
                }
            }

            // Can apply after the imported block, and then a second note follows another separator
            // in the same status.
            if (itemOverwritten)
            {
                if (status == "")
                {
                    statusCode = -10;
                    status = Constants.ItemImportedNoMetadata;
                }
                else
                {
                    status += Constants.ItemImportedSeparator;
                }

                if (taskType == Constants.TaskTypeImport)
                {
                    status += Constants.OverwrittenVersion;
                }
                else
                {
                    status += Constants.OverwrittenLastVersion;
                }
            }

            // The attachments note is used only when nothing else has set a status for the item.
            if (attachmentsProcessed && status == "")
            {
                statusCode = -10;
                status = Constants.AttachmentsUpdatedStatus;
                status += Constants.AttachmentsUpdatedSuffix;
            }

            // A blocked, imported, overwritten or attachments-only item finishes its reporting
            // here and returns false. This holds even when the item was changed, so the caller's
            // create path does not run for it.
            if (!currentItemCanBeUpdated || itemImported || itemOverwritten || attachmentsProcessed)
            {
                if (isAggregatingSkippedItems)
                {
                    // skippedHeaderWritten is shared across items, so the header is written once,
                    // the first time a matched lookup row is written.
                    if (!skippedHeaderWritten && isLookupMatched)
                    {
                        skippedHeaderWritten = true;
                        WriteSkippedItemsHeader();
                    }

                    WriteSkippedItem(currentRow, additionalStatus);
                    statusDetails = AppendMessage(statusDetails, Constants.LookupStatusPrefix + additionalStatus);
                }

                if (batchFileUpdated)
                {
                    // A separator is added only after existing text that does not already end with
                    // one, which keeps separators from doubling.
                    if (statusDetails != string.Empty && !statusDetails.EndsWith(Constants.SeparatorCharacter))
                    {
                        statusDetails += Constants.ItemImportedSeparator;
                    }

                    statusDetails = statusDetails + Constants.BatchFileUpdated + currentBatchFilePath;
                }

                if (lookupErrorMessage != "")
                {
                    statusDetails = AppendMessage(statusDetails, Constants.LookupErrorPrefix + lookupErrorMessage);
                }

                // With the 1.0 offset that CreateItem passes, each item that stops here moves
                // progressValue by one before UpdateProgress reports it.
                progressValue += progressOffset;

                UpdateProgress();

                return false;
            }

            return true;
        }

        /// <summary>
        /// Releases the task's site resources in order. Connection settings are applied and the
        /// connection is disposed while currentSite is still set. The file-system object is then
        /// flushed for destinationSite with the user's credentials, before either site is disposed
        /// and nulled. A failure while closing the lookup connection is only logged, so the result
        /// check below still runs.
        /// </summary>
        internal override void ClearResources()
        {
            if (currentSite != null)
            {
                ApplyConnectionSettings(currentSite);

                DisposeConnection();
            }

            if (currentSite != null)
            {
                FlushFileSystemObject(destinationSite, userCredentials);

                currentSite.Dispose();
                currentSite = null;
            }

            if (destinationSite != null)
            {
                destinationSite.Dispose();
                destinationSite = null;
            }

            try
            {
                if (taskType == Constants.TaskTypeImport)
                {
                    // The lookup connection is closed only for import tasks that use the batch
                    // file as the lookup file.
                    if (itemInfo.IsBatchFileUsedAsLookupFile)
                    {
                        itemInfo.Lookup.CloseConnection();
                    }
                }
            }
            catch (Exception exception)
            {
                Logger.GetLog().WriteToLog(Constants.OperationPreMigration, Constants.LogFileClosingFailed, exception.Message);
            }

            // A run that reached Complete but counted any error, for example itemCountInError of
            // 3, is downgraded to Incomplete.
            if (alltaskresult == UpdateResult.Complete && itemCountInError > 0)
            {
                alltaskresult = UpdateResult.Incomplete;
            }
        }

        /// <summary>
        /// Executes the whole task and maps its outcome to a RunTaskResult. Any exception is logged
        /// with filepath, and the result stays Error. The final result is logged on every path.
        /// </summary>
        public RunTaskResult RunTask(string taskName, bool isScheduledRun)
        {
            RunTaskResult taskResult = RunTaskResult.Error;
            try
            {
                TaskRunnerEventSource.ReportProgress(Constants.TaskRunning, string.Empty, string.Empty, 0, 0);

                if (!Directory.Exists(tempPath))
                {
                    Directory.CreateDirectory(tempPath);
                }

                // The settings must be loaded first, because every later step reads file paths,
                // credentials and lookup options from itemInfo.
                itemInfo = TaskSettings.Load(filepath, taskType);

                // A stored credential is fetched only for scheduled runs whose destination site
                // saves one. The same value is also kept in userContextName.
                if (isScheduledRun && itemInfo.DestinationSite.SaveCredential)
                {
                    userCredentials = CredentialStore.Current.GetCredential(itemInfo.DestinationSite.UserContextName);
                    userContextName = userCredentials;
                }

                UpdatingStatus();

                // File.Copy without the overwrite argument throws when the target already exists.
                // The catch then ends the run with Error.
                File.Copy(itemInfo.GetBatchFilePath(), tempPath + Constants.BatchFile);

                // The metadata file is optional and is copied only when it exists.
                if (File.Exists(itemInfo.GetMetadataFilePath()))
                {
                    File.Copy(itemInfo.GetMetadataFilePath(), tempPath + Constants.MetadataFile);
                }

                if ((itemInfo.Lookup.MappingOption == MappingOptions.UseTemplate) &&
                    (!string.IsNullOrEmpty(itemInfo.Lookup.TemplateName)))
                {
                    // The named template folder under the install path is copied flat, top-level
                    // files only, and existing copies are overwritten. A missing template folder
                    // is skipped without a message.
                    string originalTemplateFolder = Path.Combine(ApplicationFolder.GetInstallPath() + Constants.MappingTemplatesFolder, itemInfo.Lookup.TemplateName);

                    if (Directory.Exists(originalTemplateFolder))
                    {
                        string temporaryTemplateFolder = Path.Combine(tempPath, itemInfo.Lookup.TemplateName);
                        Directory.CreateDirectory(Path.Combine(tempPath, itemInfo.Lookup.TemplateName));

                        foreach (string fileName in Directory.GetFiles(originalTemplateFolder))
                        {
                            FileInfo templateFileInfo = new FileInfo(fileName);
                            File.Copy(
                                templateFileInfo.FullName,
                                temporaryTemplateFolder + Constants.DoubleBackSlash + templateFileInfo.Name,
                                true);

                            templateFileInfo = null;
                        }
                    }
                }

                ActionProcessingForAllItems();

                Logger.GetLog().WriteToLog(Constants.OperationPreMigration, Constants.ProcessCompletedStatus, alltaskresult.ToString());

                // Complete maps to Successful, and CouldntContinue or Processing map to Error. The
                // two incomplete reasons map to their own results. Any other value, Incomplete
                // included, leaves the initial Error.
                if (alltaskresult == UpdateResult.Complete)
                {
                    taskResult = RunTaskResult.Successful;
                }
                else if (alltaskresult == UpdateResult.CouldntContinue || alltaskresult == UpdateResult.Processing)
                {
                    taskResult = RunTaskResult.Error;
                }
                else if (alltaskresult == UpdateResult.InCompleteByEvalLimit)
                {
                    taskResult = RunTaskResult.IncompleteByLimit;
                }
                else if (alltaskresult == UpdateResult.InCompleteByCancellation)
                {
                    taskResult = RunTaskResult.InCompleteByCancellation;
                }

                // Progress is set to 100 only on the path without an exception.
                progressPercent = 100;
                UpdateProgress();
            }
            catch (Exception exception)
            {
                Logger.GetLog().WriteToLog(Constants.OperationPreMigration, Constants.ProcessCompletedStatus, filepath, exception.Message);
            }

            Logger.GetLog().WriteToLog(Constants.OperationPreMigration, Constants.ProcessCompletedStatus, taskResult.ToString());

            return taskResult;
        }

        /// <summary>
        /// Returns Successful for any input without inspecting it.
        /// </summary>
        public RunTaskResult ValidateTaskSettings(TaskDefinition taskBase)
        {
            return RunTaskResult.Successful;
        }

        /// <summary>
        /// Sets isCancelled and deactivates the request processor. When a request queue exists, it
        /// also asks the queue to cancel its queued requests. A failure is logged, and the method
        /// returns false on every path, including when cancelling succeeded.
        /// </summary>
        public bool CancelTask()
        {
            try
            {
                isCancelled = true;
                requestProcessor.SetActive(false);

                if (requestQueue != null)
                {
                    requestQueue.Process(RequestType.CancelQueuedRequests);
                }
            }
            catch (Exception exception)
            {
                Logger.GetLog().WriteToLog(
                    Constants.OperationProcessFolder,
                    Constants.TaskCancellationFailed,
                    exception.Message);
            }

            return false;
        }

        /// <summary>
        /// A non-empty lastErrorMessage takes precedence over the passed text, and whichever is
        /// chosen is trimmed.
        /// </summary>
        private string GetErrorMessage(string errorMessageText)
        {
            string errorMessage = errorMessageText;
            if (!string.IsNullOrEmpty(lastErrorMessage))
            {
                errorMessage = lastErrorMessage;
            }

            return errorMessage.Trim();
        }

        /// <summary>
        /// Chooses the message in the same way as GetErrorMessage: lastErrorMessage wins when it is
        /// set.
        /// </summary>
        private string GetLookupErrorMessage(string lookupErrorMessageText)
        {
            string errorMessage = lookupErrorMessageText;
            if (!string.IsNullOrEmpty(lastErrorMessage))
            {
                errorMessage = lastErrorMessage;
            }

            return errorMessage.Trim();
        }

        /// <summary>
        /// Cuts the message to size characters only when it is longer and size is positive. For
        /// example, "abcdef" with 4 gives "abcd", and any size of 0 or below returns the message
        /// unchanged.
        /// </summary>
        private string TruncateMessage(string logMessage, int size)
        {
            if ((logMessage.Length > size) && (size > 0))
            {
                return logMessage.Substring(0, size);
            }

            return logMessage;
        }

        /// <summary>
        /// Validates the lookup metadata source and, on success, loads metadataContent and builds
        /// columnToImport. Default mapping, or the EmployeeDetails template with ImportAll, takes
        /// every sheet column. Otherwise MetadataOption decides, as traced below. A failed
        /// validation returns false without counting an error. An exception counts one error and
        /// leaves either the invalid-file marker or the exception text in metadataFilePath.
        /// </summary>
        private bool ProcessLookupConditions()
        {
            List<string> mappedOriginalColumn;
            try
            {
                if (itemInfo.Lookup.ValidateMetadataSource(
                    itemInfo.Lookup.MetadataFile,
                    itemInfo.Lookup.MetadataSheet))
                {
                    metadataFilePath = Constants.EmptyString;
                    metadataContent = itemInfo.Lookup.MetadataTable;
                    columnToImport = new List<DataColumn>();
                    if ((itemInfo.Lookup.MappingOption == MappingOptions.Default) ||
                        ((itemInfo.Lookup.MappingOption == MappingOptions.UseTemplate) &&
                        (itemInfo.Lookup.TemplateName == Constants.EmployeeDetails) &&
                        (itemInfo.Lookup.MetadataOption == MetadataOptions.ImportAll)))
                    {
                        // These are the table's own DataColumn objects. Mapped columns are added
                        // below as new DataColumn objects named after their destination.
                        foreach (DataColumn currentColumn in metadataContent.Columns)
                        {
                            columnToImport.Add(currentColumn);
                        }

                        return true;
                    }

                    mappedOriginalColumn = new List<string>();
                    List<string> mappedDestinationColumns = new List<string>();
                    switch (itemInfo.Lookup.MetadataOption)
                    {
                        case MetadataOptions.ImportAll:
                            // Worked example: mappings A to X (single line text) and B to Y
                            // (another type), with sheet columns A, B, C and X. This loop adds a
                            // new X. The loop after it skips A as a mapped text source and X as a
                            // destination, and keeps B and C. The result is X, B, C.
                            foreach (MappingColumns mappingColumn in metadata.ColumnMapping.Columns)
                            {
                                mappedDestinationColumns.Add(mappingColumn.Destination);
                                if (string.Equals(mappingColumn.type, Constants.SingleLineText, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    columnToImport.Add(new DataColumn(mappingColumn.Destination));
                                    mappedOriginalColumn.Add(mappingColumn.Source);
                                }
                            }

                            foreach (DataColumn originalColumn in metadataContent.Columns)
                            {
                                if (!mappedDestinationColumns.Contains(originalColumn.ColumnName) &&
                                    !mappedOriginalColumn.Contains(originalColumn.ColumnName))
                                {
                                    columnToImport.Add(originalColumn);
                                }
                            }

                            break;
                        case MetadataOptions.ImportSelected:
                            // ImportSelected keeps only the destinations of single-line-text
                            // mappings and takes no unmapped sheet columns.
                            foreach (MappingColumns mappingColumn in metadata.ColumnMapping.Columns)
                            {
                                if (string.Equals(mappingColumn.type, Constants.SingleLineText, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    columnToImport.Add(new DataColumn(mappingColumn.Destination));
                                }
                            }

                            break;
                        default:
                            break;
                    }

                    return true;
                }
            }
            catch (Exception exception)
            {
                Logger.GetLog().WriteToLog(Constants.OperationPreMigration, Constants.LookupValidationFailed, exception.Message);
                itemCountInError++;
                // A missing metadata file is reported with the invalid-file marker. Otherwise the
                // exception text itself is stored as the path value for reporting.
                if (!File.Exists(itemInfo.Lookup.MetadataFile))
                {
                    metadataFilePath = Constants.InvalidMetadataFile;
                }
                else
                {
                    metadataFilePath = exception.Message.Trim();
                }
            }

            return false;
        }

        /// <summary>
        /// Works like the overload without parameters, and also returns the sheet's row count
        /// through rowCount. It sets itemInfo.Paginate before validating, so paging stays on even
        /// when validation fails. On success it clears lookupFileError, and exceptions are logged
        /// under the page-level lookup message.
        /// </summary>
        private bool ProcessLookupConditions(out long rowCount)
        {
            // rowCount is assigned first so it has a value on every path, including the exception
            // path.
            rowCount = 0L;
            itemInfo.Paginate = true;
            try
            {
                if (itemInfo.Lookup.ValidateMetadataSource(
                    itemInfo.Lookup.MetadataFile,
                    itemInfo.Lookup.MetadataSheet,
                    out rowCount))
                {
                    metadataFilePath = Constants.EmptyString;
                    lookupFileError = Constants.EmptyString;
                    metadataContent = itemInfo.Lookup.MetadataTable;
                    columnToImport = new List<DataColumn>();
                    if ((itemInfo.Lookup.MappingOption == MappingOptions.Default) ||
                        ((itemInfo.Lookup.MappingOption == MappingOptions.UseTemplate) &&
                        (itemInfo.Lookup.TemplateName == Constants.EmployeeDetails) &&
                        (itemInfo.Lookup.MetadataOption == MetadataOptions.ImportAll)))
                    {
                        foreach (DataColumn currentColumn in metadataContent.Columns)
                        {
                            columnToImport.Add(currentColumn);
                        }

                        return true;
                    }

                    // Builds the same column list as the overload without parameters. The worked
                    // example there gives X, B, C here too.
                    List<string> mappedOriginalColumn= new List<string>();
                    List<string> mappedDestinationColumns = new List<string>();
                    switch (itemInfo.Lookup.MetadataOption)
                    {
                        case MetadataOptions.ImportAll:
                            foreach (MappingColumns mappingColumn in metadata.ColumnMapping.Columns)
                            {
                                mappedDestinationColumns.Add(mappingColumn.Destination);
                                if (string.Equals(mappingColumn.type, Constants.SingleLineText, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    columnToImport.Add(new DataColumn(mappingColumn.Destination));
                                    mappedOriginalColumn.Add(mappingColumn.Source);
                                }
                            }

                            foreach (DataColumn originalColumn in metadataContent.Columns)
                            {
                                if (!mappedDestinationColumns.Contains(originalColumn.ColumnName) &&
                                    !mappedOriginalColumn.Contains(originalColumn.ColumnName))
                                {
                                    columnToImport.Add(originalColumn);
                                }
                            }

                            break;
                        case MetadataOptions.ImportSelected:
                            foreach (MappingColumns mappingColumn in metadata.ColumnMapping.Columns)
                            {
                                if (string.Equals(mappingColumn.type, Constants.SingleLineText, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    columnToImport.Add(new DataColumn(mappingColumn.Destination));
                                }
                            }

                            break;
                        default:
                            break;
                    }

                    return true;
                }
            }
            catch (Exception exception)
            {
                Logger.GetLog().WriteToLog(Constants.OperationPreMigration, Constants.PageLookupValidationFailed, exception.Message);
                itemCountInError++;
                // Reports a missing file or the exception text through metadataFilePath, exactly
                // as the overload without parameters does.
                if (!File.Exists(itemInfo.Lookup.MetadataFile))
                {
                    metadataFilePath = Constants.InvalidMetadataFile;
                }
                else
                {
                    metadataFilePath = exception.Message.Trim();
                }
            }

            return false;
        }

        #endregion [private]

        #endregion [Methods]
    }
}
