/*
 * Runs the row-by-row update loop for document imports and for folder or list-item updates.
 * UpdateProcess reads each batch row on its own and works out from it the row's action, its delete
 * option or folder flags, and its destination URL. It then opens or reuses the destination list,
 * resolves the target with GetRemoteObject and passes it to Update. The open list, its reference
 * field, prevDesUrl and the last resolved object are kept in fields between rows, so a row whose
 * destination lies under the list opened for an earlier row skips reopening it. A row that fails
 * is logged, recorded through the _action* fields and tracking calls, and skipped. Cancellation or
 * an evaluation limit ends the loop, and EndUpdateProcess runs once the loop is done.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Linq;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using System.Globalization;
using Pelvera.Windows.Application.Forms;
using System.Windows.Forms;
using Pelvera.DMS;
using Pelvera.DMS.AllList.Updating.ProcessManagement;
using System.IO;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.DataManagement;
using Pelvera.SharePoint.Remoting.ModelManagement;
using Pelvera.SharePoint.Remoting.QueryManagement;
using Pelvera.UserInterface.TypeEditors;
using FileUtility = Pelvera.Common.FileUtility;
using Object=System.Object;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.DMS.AllList.Updating.Parsing;
using Pelvera.Common.Task;
using Pelvera.Windows.Application.Text;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Document / List Item Content Update Process

        internal override void UpdateProcess()
        {
            // prevDesUrl holds the ProperPath of the list opened for earlier rows, and an empty
            // value forces the next row to open a list. GetList fills updelquery with a message,
            // which becomes the row's remark when the list can't be read.
            string prevDesUrl = string.Empty, updelquery = string.Empty, errormsg = string.Empty;
            // No row runs unless both setup calls return true. Because && short-circuits,
            // BeginUpdateProcess is skipped when PrepareUpdateProcess fails, but EndUpdateProcess
            // at the bottom still runs in either case.
            if (PrepareUpdateProcess() && BeginUpdateProcess())
            {
                // Rows are fetched by index, one page at a time, so iteration i handles source row
                // i, and _importSourceCount sets how many rows are tried.
                for (int i = 0; i < _importSourceCount; i++)
                {
                    DataRow dataRow = null;
                    // The per-row result fields are reset here so the previous row's version,
                    // remarks, status or result code can't show up in this row's tracking.
                    _actionDestinationFileVersion = Localization.TaskRunnerCore_UpdateProcess_1;
                    _actionRemarks = "";
                    _actionStatus = "";
                    _actionResult = 0;

                    try
                    {
                        // Only imports that use the batch file as the lookup, plus folder and
                        // list-item updates, read a row here. Any other task type leaves dataRow
                        // null, and that row is logged as a read error below.
                        if (_taskType == Localization.ImportDocuments && _taskSettings.IsBatchFileUsedAsLookupFile)
                        {
                            _actionSource = _taskSettings.Lookup.MetadataFile;
                            // Reading page i with a page size of 1 leaves row i as the only entry
                            // in ContentTable, which is why Rows[0] is used.
                            _taskSettings.Lookup.ReadPage(i, 1, false);
                            dataRow = _taskSettings.Lookup.ContentTable.Rows[0];
                        }
                        else if (_taskType == Localization.UpdateFolders || _taskType == Localization.UpdateListItems)
                        {
                            _actionSource = _taskSettings.DestinationSite.TargetLibraryUrl.Trim();
                            _taskSettings.UpdateItems.ReadPage(i, 1, false);
                            dataRow = _taskSettings.UpdateItems.ContentTable.Rows[0];
                        }

                    }
                    catch (Exception ex)
                    {
                        // A failed read nulls dataRow, so the check just below logs the row index
                        // and skips the row.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, ex.Message);
                        dataRow = null;
                    }

                    if (dataRow == null)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.BatchFileReadError, i.ToString());                       
                    }
                    else
                    {
                        // CanProceed is checked once per row, before any remote work for that row,
                        // so stopping always happens between rows and never partway through one.
                        if (!CanProceed)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.UserCancellation, i.ToString());
                            // The run ends for the reason Update gives (TaskRunnerCore.ProcessFoldersAndItems), not as a run that never began.
                            _updateResult = !CanContinueUpdate ? UpdateResult.CouldntContinue : IsTaskCancelled ? UpdateResult.InCompleteByCancellation : UpdateResult.InCompleteByEvalLimit;
                            // Breaking out still reaches EndUpdateProcess after the loop.
                            break;
                        }

                        // This flag becomes true only after Update returns true below, so a row
                        // that is skipped or rejected ends with it false.
                        _canIncludeInOverallProgress = false;                      
                        _sourceIndex = i;

                        // New name and folder are cleared each row, so only a row whose own
                        // columns hold values sets them.
                        _newFolder = String.Empty;
                        _newName = String.Empty;

                        //Get item level management values from metdata file
                        if (_taskType == Localization.ImportDocuments)
                        {
                            try
                            {
                                // The column names come from the metadata settings and are read
                                // again for every row.
                                _referenceColumnDisplayName = _taskSettings.Metadata.ReferenceColumn;
                                _actionColumn = _taskSettings.Metadata.ActionColumn;
                                _attachmentColumn = _taskSettings.Metadata.AttachmentColumn;


                                // Each optional column is looked up with IndexOf, which returns -1
                                // when the column is absent, and a DBNull cell becomes an empty
                                // string rather than the text of DBNull.
                                if (dataRow.Table.Columns.IndexOf(Localization.New_Name) != -1)
                                {
                                    _newName = System.DBNull.Value.Equals(dataRow[Localization.New_Name]) ? "" : dataRow[Localization.New_Name].ToString();
                                }

                                if (dataRow.Table.Columns.IndexOf(Localization.New_Folder) != -1)
                                {
                                    _newFolder = System.DBNull.Value.Equals(dataRow[Localization.New_Folder]) ? "" : dataRow[Localization.New_Folder].ToString();
                                }

                                // _actionReferenceValue is cleared first, so when the reference
                                // column is missing it stays empty.
                                if (_taskSettings.Metadata.ReferenceOption)
                                {
                                    _actionReferenceValue = string.Empty;
                                    if (dataRow.Table.Columns.IndexOf(_referenceColumnDisplayName) != -1)
                                    {                                        
                                        _referenceValue = System.DBNull.Value.Equals(dataRow[_referenceColumnDisplayName]) ? "" : dataRow[_referenceColumnDisplayName].ToString();
                                        _actionReferenceValue = _referenceValue;                                        
                                    }

                                }
                                else
                                {
                                    _referenceValue = "";
                                    _actionReferenceValue = "";
                                }

                                // The action column is read only when mixed actions are on and the
                                // column exists.
                                if (_taskSettings.Metadata.MixedActionOption && dataRow.Table.Columns.IndexOf(_actionColumn) != -1)
                                {
                                    _actionValue = System.DBNull.Value.Equals(dataRow[_actionColumn]) ? "" : dataRow[_actionColumn].ToString();
                                }

                                if (_taskSettings.Metadata.AttachmentOption && dataRow.Table.Columns.IndexOf(_attachmentColumn) != -1)
                                {
                                    _attachmentValue = System.DBNull.Value.Equals(dataRow[_attachmentColumn]) ? "" : dataRow[_attachmentColumn].ToString();
                                }

                            }
                            catch (Exception ex)
                            {
                                // A failure while reading these columns is only logged, and the
                                // row goes on with whatever values were assigned before the
                                // exception.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.Item_Level_Metadata_Read_Error, ex.Message);
                            }

                            // determine action
                            try
                            {
                                // In mixed-action mode, VersionSuppressRequired is reset to false
                                // on each row, so only a row asking to overwrite as a new version
                                // turns it on.
                                if (_taskSettings.Metadata.MixedActionOption)
                                {
                                    _taskSettings.FileOptions.VersionSuppressRequired = false;

                                    if (!string.IsNullOrEmpty(_actionValue))
                                    {
                                        // The third argument to String.Compare makes each match
                                        // ignore letter case. The three create-new texts map to
                                        // Update, not to CreateNew; CreateNew comes only from the
                                        // create-as-new-item texts further down.
                                        if ((String.Compare(_actionValue, Localization.CreateNewItem, true) == 0) || (String.Compare(_actionValue, Localization.CreateNew, true) == 0) || (String.Compare(_actionValue, Localization.CreateNewVersion, true) == 0))
                                        {
                                            _action = ItemActionOptions.Update;
                                        }
                                        else if ((String.Compare(_actionValue, Localization.UpdateOrCreate, true) == 0) || (String.Compare(_actionValue, Localization.UpdateORCreateNew, true) == 0))
                                        {
                                            _action = ItemActionOptions.UpdateOrCreate;
                                        }
                                        else if ((String.Compare(_actionValue, Localization.CreateAsNewItem, true) == 0) || (String.Compare(_actionValue, Localization.CreateNewItemAndFolder, true) == 0) || (String.Compare(_actionValue, Localization.CreateAsNewItemFolder, true) == 0))
                                        {
                                            _action = ItemActionOptions.CreateNew;
                                        }
                                        else if ((String.Compare(_actionValue, Localization.Overwrite, true) == 0) || (String.Compare(_actionValue, Localization.OverwriteItem, true) == 0))
                                        {
                                            _action = ItemActionOptions.OverwriteItem;
                                        }
                                        else if ((String.Compare(_actionValue, Localization.OverwriteAsNewVersion, true) == 0) || (String.Compare(_actionValue, Localization.OverwriteVersion, true) == 0))
                                        {
                                            // Overwriting as a new version differs from the
                                            // create-new-version texts only in setting
                                            // VersionSuppressRequired.
                                            _action = ItemActionOptions.Update;
                                            _taskSettings.FileOptions.VersionSuppressRequired = true;
                                        }
                                        else if (String.Compare(_actionValue, Localization.DeleteItem, true) == 0)
                                        {
                                            _action = ItemActionOptions.Delete;
                                        }
                                        else if (String.Compare(_actionValue, Localization.DeleteAttachments, true) == 0)
                                        {
                                            _action = ItemActionOptions.DeleteAttachments;
                                        }
                                        else
                                        {
                                            // An action text that matches none of the known texts
                                            // sets None.
                                            _action = ItemActionOptions.None;
                                        }
                                    }
                                }
                                else
                                {
                                    // Without mixed actions, one action from the metadata settings
                                    // applies to every row; OverwriteVersion maps to Update with
                                    // no version suppression. The options page (022 FileVersionStatusView)
                                    // saves InsertNewItems, UpdateWithTracking, UpdateWithOutFileVersion
                                    // and OverwriteItems for the same choices.
                                    switch (_taskSettings.Metadata.ItemAction)
                                    {
                                        case ItemActionOptions.CreateNew:
                                        case ItemActionOptions.InsertNewItems:
                                            _action = ItemActionOptions.CreateNew;
                                            break;
                                        case ItemActionOptions.UpdateOrCreate:
                                            _action = ItemActionOptions.UpdateOrCreate;
                                            break;
                                        case ItemActionOptions.OverwriteItem:
                                        case ItemActionOptions.OverwriteItems:
                                            _action = ItemActionOptions.OverwriteItem;
                                            break;
                                        case ItemActionOptions.OverwriteVersion:
                                        case ItemActionOptions.UpdateWithTracking:
                                        case ItemActionOptions.UpdateWithOutFileVersion:
                                            _action = ItemActionOptions.Update;
                                            break;
                                        case ItemActionOptions.Delete:
                                            _action = ItemActionOptions.Delete;
                                            break;
                                        // When the saved item action is none of the handled cases,
                                        // the error is logged and the action falls back to the
                                        // task's base action type: Update gives Update, Delete
                                        // gives Delete, and anything else gives None with a second
                                        // log entry.
                                        default:
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate,
                                                                                         Localization.ItemActionError);

                                                switch (_taskSettings.ActionType)
                                                {
                                                    case BaseActionType.Update:
                                                        _action = ItemActionOptions.Update;
                                                        break;
                                                    case BaseActionType.Delete:
                                                        _action = ItemActionOptions.Delete;
                                                        break;
                                                    default:
                                                        _action = ItemActionOptions.None;

                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.USER_DEFINED_COLUMNS_NOT_FOUND);
                                                        break;
                                                }

                                            }
                                            break;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // An exception here is logged and the row goes on to the
                                // destination steps.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.Action, ex.Message);
                            }
                        }
                        else if ((_taskType == Localization.UpdateFolders || _taskType == Localization.UpdateListItems))
                        {
                            // For folder and list-item updates, the action cell is compared with
                            // ==, so the match is exact and case-sensitive, unlike the import
                            // branch. A delete row becomes Delete when _applyDeleteCondition is
                            // true and DeleteAll when it is false, and any other text becomes
                            // UpdateAll.
                            _actionValue = System.DBNull.Value.Equals(dataRow[Localization.ActionColumn]) ? "" : dataRow[Localization.ActionColumn].ToString();
                            if (_actionValue == Localization.DeleteItem)
                            {
                                if (_applyDeleteCondition == true)
                                {
                                    _action = ItemActionOptions.Delete;
                                }
                                else
                                {
                                    _action = ItemActionOptions.DeleteAll;
                                }
                            }
                            else
                            {
                                _action = ItemActionOptions.UpdateAll;
                            }
                        }

                        try
                        {
                            // For folder updates, every delete uses DeleteFolderItemsInstantly,
                            // and a non-delete action leaves _deleteOption as it already was.
                            if (_taskType == Localization.UpdateFolders)
                            {
                                if (_action == ItemActionOptions.Delete || _action == ItemActionOptions.DeleteAll)
                                {
                                    _deleteOption = FolderDeleteOption.DeleteFolderItemsInstantly;
                                }                                
                            }
                            else
                            {
                                // For every other task type, the reference value picks the delete
                                // scope. For example, a value equal to DeleteFoldersOnlyWithItems
                                // gives DeleteFolderItems, and any text that is not listed gives
                                // DeleteFolderItemsInstantly.
                                if (_action == ItemActionOptions.Delete || _action == ItemActionOptions.DeleteAll)
                                {
                                    if (_referenceValue == Localization.DeleteFolderItemsAndTheFolders)
                                    {
                                        _deleteOption = FolderDeleteOption.DeleteFolderItemsInstantly;
                                    }
                                    else if (_referenceValue == Localization.DeleteFolderWithItemsInThatFolderOnly)
                                    {
                                        _deleteOption = FolderDeleteOption.DeleteTopLevelItemsOnly;
                                    }
                                    else if (_referenceValue == Localization.DeleteFoldersOnlyWithItems)
                                    {
                                        _deleteOption = FolderDeleteOption.DeleteFolderItems;
                                    }                                    
                                    else if (_referenceValue == Localization.DeleteAllItemsButRetainTHeFolders)
                                    {
                                        _deleteOption = FolderDeleteOption.DeleteItemButKeepFoldersIntact;
                                    }
                                    else
                                    {
                                        _deleteOption = FolderDeleteOption.DeleteFolderItemsInstantly;
                                    }
                                }
                                else
                                {
                                    // For non-delete actions, the same reference texts set the
                                    // four FolderOptions flags. Each branch assigns all four, so
                                    // no flag carries over from an earlier row. A text that is not
                                    // listed processes all folders and their items.
                                    if (_referenceValue == Localization.DeleteFolderItemsAndTheFolders)
                                    {
                                        _taskSettings.FolderOptions.ProcessAllFolders = true;
                                        _taskSettings.FolderOptions.ProcessFolderItems = true;

                                        _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = false;
                                        _taskSettings.FolderOptions.ProcessTopLevelOnly = false;
                                    }
                                    else if (_referenceValue == Localization.DeleteFolderWithItemsInThatFolderOnly)
                                    {
                                        _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = true;
                                        _taskSettings.FolderOptions.ProcessTopLevelOnly = true;

                                        _taskSettings.FolderOptions.ProcessAllFolders = false;
                                        _taskSettings.FolderOptions.ProcessFolderItems = false;
                                    }
                                    else if (_referenceValue == Localization.DeleteFoldersOnlyWithItems)
                                    {
                                        _taskSettings.FolderOptions.ProcessAllFolders = true;

                                        _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = false;
                                        _taskSettings.FolderOptions.ProcessTopLevelOnly = false;
                                        _taskSettings.FolderOptions.ProcessFolderItems = false;
                                    }
                                    else if (_referenceValue == Localization.DeleteAllItemsButRetainTHeFolders)
                                    {
                                        _taskSettings.FolderOptions.ProcessFolderItems = true;

                                        _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = false;
                                        _taskSettings.FolderOptions.ProcessTopLevelOnly = false;
                                        _taskSettings.FolderOptions.ProcessAllFolders = false;
                                    }
                                    else
                                    {
                                        _taskSettings.FolderOptions.ProcessAllFolders = true;
                                        _taskSettings.FolderOptions.ProcessFolderItems = true;

                                        _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = false;
                                        _taskSettings.FolderOptions.ProcessTopLevelOnly = false;
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failure while choosing these options is logged, and the row still
                            // goes on to read its destination.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.Process_Option_Read_Error, ex.Message);
                        }


                        // read destination url

                        try
                        {
                            // The destination is unescaped before use, so stored URLs may be
                            // percent-encoded; a missing or empty destination skips the row.
                            // A batch file with no destination column (the library wizard's) updates the
                            // task's own list.
                            if (!dataRow.Table.Columns.Contains(Localization.DESTINATION_FILE))
                                _destinationPath = _taskSettings.DestinationSite.URL.TrimEnd('/') + Localization.ForwardSlash + _taskSettings.DestinationSite.TargetLibraryUrl.Trim('/');
                            else
                            _destinationPath = System.DBNull.Value.Equals(dataRow[Localization.DESTINATION_FILE]) ? "" : dataRow[Localization.DESTINATION_FILE].ToString();
                            _destinationPath = UnescapeDataString(_destinationPath);
                            _actionBaseUrl = _destinationPath;                                                      
                            _actionDestination = _destinationPath;
                            // The UI gets the unescaped destination before the emptiness check, so
                            // even a row that is then skipped shows its destination.
                            UpdateImportProcessUI();

                            if (System.DBNull.Value.Equals(_destinationPath) || String.IsNullOrEmpty(_destinationPath))
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.DestinationPathNotFound, i.ToString());
                                // This skip only writes a log entry. It does not count a file
                                // error or call the tracking methods.
                                continue;
                            }
                        }
                        catch (Exception ex)
                        {
                            // When reading the destination throws, the row is skipped after
                            // logging, with no tracking entry.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.Destination_Library_URL, ex.Message);
                            continue;
                        }

                        // The action fields are set again after unescaping, so tracking reports
                        // the final destination.
                        _actionName = Localization.FileUpdateAction;
                        _actionDestination = _destinationPath;
                        _actionBaseUrl = _destinationPath;

                        // The open list is kept when the destination equals prevDesUrl, ignoring
                        // case, or when the lowercased destination matches prevDesUrl followed by
                        // the ForwardSlash and Asterisk texts as an IsLike pattern. Any other
                        // destination, or an empty prevDesUrl, opens a list.
                        if ((prevDesUrl == String.Empty) || ((String.Compare(prevDesUrl, _destinationPath, true, CultureInfo.InvariantCulture) != 0) && !StringFormat.IsLike(_destinationPath.ToLower(), prevDesUrl.ToLower() + Localization.ForwardSlash + Localization.Asterisk)))
                        {
                            // updelquery is cleared so a message left by an earlier GetList call
                            // can't be reported for this one.
                            updelquery = String.Empty;
                            try
                            {
                                // UpdateChoicesFields runs against the old list's cache before
                                // that list is disposed, so it has to come before Dispose and
                                // before _destinationList is replaced.
                                if (_destinationList != null)
                                {
                                    UpdateChoicesFields(_listCache, _destinationCredentials);

                                    _destinationList.Dispose();
                                    _destinationList = null;
                                }

                                // The marquee is turned on while the list is opened and turned off
                                // after this block when the row is not skipped.
                                TaskRunnerEventSource.OnTaskRunnerMarquee(true);
                                UpdateImportProcessUI();
                                // A new request manager is created for each list switch, with the
                                // shared cookie container so authentication carries over; a connection
                                // the run already holds when it opens its first list serves that list.
                                _destinationRequestManager = prevDesUrl == String.Empty && _destinationRequestManager != null ? _destinationRequestManager : new RequestManager(_destinationCredentials, GetRequestParity(), _authentication, _taskSettings.DestinationSite.Provider, null, _taskType.StartsWith(Localization.ImportDataCode));
                                // The CSOM option and the shared cookie container are applied on
                                // every switch, whether the manager was just created or reused.
                                _destinationRequestManager.SetCsomApiOption(_taskSettings.DestinationSite.UseCsomApi);
                                _destinationRequestManager.SetCookieContainer(_cookieContainer);

                                // GetList may put a message in updelquery, and that message is
                                // used as the remark when no usable list comes back.
                                _destinationList = GetList(_destinationPath, _destinationRequestManager, ref updelquery);

                                // A destination that resolves to a File is handled as a missing
                                // list in the else branch below.
                                if (_destinationList != null && _destinationList.Type != RemoteObjectType.File)
                                {
                                    // Check list type

                                    if (_taskType == Localization.UpdateFolders)
                                    {
                                        // Folder updates skip the internal-rule step. They gather
                                        // the list information, build the metadata rule table,
                                        // then choose the default reference field.
                                        GatherDestinationListInformation(_destinationList);
                                        PrepareCustomMetadataRuleTableStructure();

                                        PerformDefaultReferenceFieldAssociation();
                                    }
                                    else
                                    {
                                        // The error text is cleared before
                                        // PrepareInternalRuleForUserDefinedColumn runs, so only an
                                        // error from this call stops the metadata rule table from
                                        // being built.
                                        _prepareInternalRuleError = "";
                                        GatherDestinationListInformation(_destinationList);
                                        PrepareInternalRuleForUserDefinedColumn();

                                        if (String.IsNullOrEmpty(_prepareInternalRuleError))
                                        {
                                            PrepareCustomMetadataRuleTableStructure();
                                        }

                                        PerformDefaultReferenceFieldAssociation();
                                        // For any action other than CreateNew, the default
                                        // reference field is replaced when its display name
                                        // differs, ignoring case, from the configured reference
                                        // column.
                                        if (_action != ItemActionOptions.CreateNew)
                                        {
                                            if (_referenceField == null || (String.Compare(_referenceColumnDisplayName, _referenceField.DisplayName, true, CultureInfo.InvariantCulture) != 0))
                                            {
                                                // A default LinkTitleNoMenu field paired with a
                                                // configured Title column turns reference matching
                                                // off. Because the setting lives on _taskSettings,
                                                // it stays off for later rows as well.
                                                if (_referenceField != null && (_referenceField.InternalName == Localization.LinkTitleNoMenu) && (String.Compare(_referenceColumnDisplayName, Localization.Title, true, CultureInfo.InvariantCulture) == 0))
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.LinkTitle_For_Title_Column_Not_Supported_In_Import);
                                                    _taskSettings.Metadata.ReferenceOption = false;
                                                }
                                                else
                                                {
                                                    // The lookup file's row key (CSV_ID) names the item by its ID.
                                                    _referenceField = GetReferenceField(String.Equals(_referenceColumnDisplayName, Pelvera.DocKIT.AllList.Updating.Model.Consts.CSV_ID, StringComparison.OrdinalIgnoreCase) ? "ID" : _referenceColumnDisplayName);
                                                }
                                            }
                                        }
                                        
                                    }

                                    // The reference field's display and internal names become the
                                    // ones used for matching from here on.
                                    if (_referenceField != null)
                                    {
                                        _referenceColumnDisplayName = _referenceField.DisplayName;
                                        _referenceColumnInternalName = _referenceField.InternalName;

                                        if(_referenceField.IsCreationRdoCbxTxt == true)
                                        {
                                            _referenceField.ProcessOptionCXBXTV(_taskRunUpdationPath);
                                        }
                                    }
                                    else
                                    {
                                        // A list without a reference field fails the row with
                                        // -700. prevDesUrl is left unchanged, so a later row with
                                        // the same destination opens the list again.
                                        _actionResult = -700;
                                        _actionRemarks = "";
                                        _actionStatus = Localization.Not_Found_Reference_Or_ActionColumn;
                                        _fileErrors++;
                                        TrackUpdateProcess();                                       
                                        TrackListItemProcessCount();
                                        continue;
                                    }

                                    // prevDesUrl is set to the list's ProperPath rather than the
                                    // row's own destination, so later rows under that path keep
                                    // this list.
                                    CacheList();
                                    prevDesUrl = _destinationList.ProperPath;                                    
                                    _actionBaseUrl = _destinationList.ProperPath;
                                    UpdateExportLibrarySettings(_destinationList);
                                    _actionDestination = _destinationPath;
                                    // The result fields are reset after the list switch so this
                                    // row's tracking starts clean. The library settings are saved,
                                    // and the track entries are cleared for the new list.
                                    _actionDestinationFileVersion = Localization.TaskRunnerCore_UpdateProcess_1;
                                    _actionRemarks = "";
                                    _actionStatus = "";
                                    _actionResult = 0;
                                    
                                    // Settigns persistance
                                    SerializeLibrarySettings();
                                    ClearTrackEntries();
                                }
                                else
                                {
                                    // The GetList message is used when there is one, and otherwise
                                    // a generic text. Clearing prevDesUrl makes the next row try
                                    // to open a list again.
                                    errormsg = String.IsNullOrEmpty(updelquery) ? Localization.TaskRunnerCore_UpdateProcess_Unable_to_read_the_destination_library_ : updelquery;
                                    prevDesUrl = string.Empty;

                                    _actionResult = -700;
                                    _actionRemarks = errormsg;
                                    _actionStatus = Localization.Destination_Library_Not_Found;
                                    _fileErrors++;
                                    TrackListItemProcessCount();
                                    TrackUpdateProcess();
                                    continue;
                                }
                            }
                            catch (Exception ex)
                            {
                                // An exception while switching lists is recorded the same way as a
                                // missing list: -700, a file error, both tracking calls, and
                                // prevDesUrl cleared.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.Unable_to_read_the_destination_library_, ex.Message);

                                prevDesUrl = string.Empty;

                                _actionResult = -700;
                                _actionRemarks = ex.Message;
                                _actionStatus = Localization.Destination_Library_Not_Found;
                                _fileErrors++;
                                TrackListItemProcessCount();
                                TrackUpdateProcess();
                                continue;
                            }
                            TaskRunnerEventSource.OnTaskRunnerMarquee(false);
                        }
                        // GetRemoteObject may also change _action and _destinationPath for import
                        // rows, as well as returning the target and its type.
                        _remoteObject = GetRemoteObject(_destinationPath, dataRow, ref _objectType);
                        if (_remoteObject == null)
                        {
                            // A folder update whose folder can't be resolved fails with -700 and
                            // clears prevDesUrl, so the list is reopened for the next row. This
                            // path skips TrackListItemProcessCount.
                            if (_taskType == Localization.UpdateFolders)
                            {
                                prevDesUrl = string.Empty;
                                _actionResult = -700;
                                _actionRemarks = Localization.DESTINATION_FOLDER_NOT_FOUND;
                                _actionStatus = Localization.Destination_Folder_Not_Found;
                                _fileErrors++;
                                TrackUpdateProcess();                                
                                continue;
                            }
                            else if (_action == ItemActionOptions.CreateNew || _action == ItemActionOptions.UpdateOrCreate || _action == ItemActionOptions.OverwriteItem || IsOverwriteVersionActionSet)
                            {

                                // When the list's ServerRelativePath equals the ForwardSlash text,
                                // the folder path is the part of the destination after the length
                                // of the web's ServerRelativeUrl. Otherwise it is the list's
                                // ServerRelativePath plus whatever the destination has beyond
                                // ProperPath.
                                string reqRelPath = string.Empty;
                                if (String.Equals(_destinationList.ServerRelativePath, Localization.ForwardSlash, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    reqRelPath = _destinationPath.Substring(_destinationList.ParentWeb.ServerRelativeUrl.Length);
                                }
                                else
                                {
                                    reqRelPath = _destinationList.ServerRelativePath + _destinationPath.Substring(_destinationList.ProperPath.Length); ;
                                }

                                if (reqRelPath.EndsWith(Localization.ForwardSlash))
                                {
                                    // The path ends with the ForwardSlash text here, so cutting at
                                    // its last occurrence drops only that trailing character.
                                    reqRelPath = reqRelPath.Substring(0, reqRelPath.LastIndexOf(Localization.ForwardSlash));
                                }

                                IRemoteFolder folder = _destinationList.GetFolder(reqRelPath);

                                // A missing folder is created only when CreateUnavailableFolders
                                // is on. With the option off, _remoteObject stays null, and an
                                // import row is then reported as not found below.
                                if (!folder.IsFolderAvailable())
                                {
                                    if (_taskSettings.FolderOptions.CreateUnavailableFolders)
                                    {
                                        if (!CreateUnavailableFolders(ref folder))
                                        {
                                            // If creating the folder fails, the row gets -2 and an
                                            // error status, the folder handle is disposed, and the
                                            // row is skipped.
                                            _actionResult = -2;
                                            _actionRemarks = Localization.CouldntcreateDestinationfolder;
                                            _actionStatus = Localization.ERROR;
                                            
                                            TrackUpdateProcess();

                                            folder.Dispose();
                                            folder = null;
                                            continue;
                                        }

                                        // Storing the created folder as the previous object means
                                        // later rows with the same base URL get it from
                                        // GetRemoteObject's cache without another lookup.
                                        _previousObject = folder;
                                        _previousObjectType = RemoteObjectType.Folder;

                                        _remoteObject = folder;
                                        _objectType = RemoteObjectType.Folder;
                                    }
                                }
                            }
                        }

                        // An import row with no target gets -2 and is tracked without calling
                        // Update. Other task types pass their target to Update even when it is
                        // null.
                        if (_taskType == Localization.ImportDocuments && _remoteObject == null)
                        {
                            _actionResult = -2;
                            _actionRemarks = Localization.DESTINATION_FOLDER_NOT_FOUND;
                            _actionStatus = Localization.DestinationFileNotFound;

                            TrackUpdateProcess();                            
                        }
                        else
                        {                            
                            if (Update(_remoteObject, _objectType))
                            {                                                                                                                           
                                try
                                {                                  
                                    // A result of 0 is handled like Complete. For example, a
                                    // result of 0 with _totalErrors at 3 gives NotComplete, while
                                    // Complete with any error count gives Completed.
                                    if (_updateResult == UpdateResult.Complete || _updateResult == 0)
                                    {                                        
                                        if (_totalErrors > 0 && _updateResult == 0)
                                        {                                            
                                            _actionStatus = Localization.NotComplete;                                            
                                        }
                                        else
                                        {                                            
                                            _actionStatus = Localization.TaskRunnerCore_UpdateProcess_Completed;                                            
                                        }
                                    }
                                    else if (_updateResult == UpdateResult.CouldntContinue)
                                    {                                        
                                        _actionStatus = Localization.NotComplete;                                        
                                    }
                                    else if (_updateResult == UpdateResult.InCompleteByEvalLimit)
                                    {                                        
                                        _actionStatus = Localization.NotCompleteByLimit;
                                    }
                                    else if (_updateResult == UpdateResult.InCompleteByCancellation)
                                    {                                        
                                        _actionStatus = Localization.Cancelled;
                                    }                                                                        

                                    // Progress is credited only for rows Update accepted: the
                                    // percentage is set to 100 and _importSourceIndex advances by
                                    // one.
                                    _canIncludeInOverallProgress = true;
                                    _percentageCompleted = 100;
                                    _importSourceIndex++;
                                    UpdateImportProcessUI();                                     
                                    TrackListItemProcessCount();

                                    // An evaluation limit or a cancellation ends the loop after
                                    // this row is recorded, while CouldntContinue lets the loop go
                                    // on to the CanProceed check on the next row.
                                    if ( _updateResult == UpdateResult.InCompleteByEvalLimit || _updateResult == UpdateResult.InCompleteByCancellation)
                                    {
                                        break;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failure while recording the status is logged, and the loop
                                    // moves on to the next row.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyUpdate, Localization.Task_Status_Tracking_Error, ex.Message);
                                }

                            }
                        }
                    }
                }
            };
            // This runs once the loop ends by break or completion, and also when either setup call
            // failed.
            EndUpdateProcess();
        }

        /// <summary>
        /// Clears _referenceField, then looks it up by internal name on the parent list. A File
        /// destination uses LinkTitleNoMenu, and any other destination tries Name first with
        /// LinkFilename as the fallback. An exception is logged, leaving the field as it was at the
        /// throw, which is null unless a lookup had already returned a field.
        /// </summary>
        private void PerformDefaultReferenceFieldAssociation()
        {
            try
            {
                _referenceField = null;
                if (_destinationList.Type == RemoteObjectType.File)
                {
                    _referenceField = _destinationList.ParentList.RemoteFields.GetFieldByInternalName(Localization.LinkTitleNoMenu);
                }
                else
                {
                    _referenceField = _destinationList.ParentList.RemoteFields.GetFieldByInternalName(Localization.Name);
                    if (_referenceField == null)
                    {
                        _referenceField = _destinationList.ParentList.RemoteFields.GetFieldByInternalName("LinkFilename");
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Localization.UpdateProcess, Localization.CategroyDestinationField, ex.Message);
            }
        }

        /// <summary>
        /// Resolves the target for a row's base URL, with one cached entry. The URL is trimmed and
        /// its trailing slashes removed, then compared case-insensitively with _previousBaseUrl. A
        /// match returns the cached object and type without a lookup. When _destinationList is
        /// null, the method returns null and leaves objectType unchanged.
        /// </summary>
        private Object GetRemoteObject(string baseUrl, DataRow itemRow, ref RemoteObjectType objectType)
        {
            Object remoteObject = null;
            baseUrl = baseUrl.Trim().TrimEnd('/');

            if (_destinationList != null)
            {
                objectType = default(RemoteObjectType);
                if (_previousBaseUrl == String.Empty || (String.Compare(_previousBaseUrl, baseUrl, true, CultureInfo.InvariantCulture) != 0))
                {
                    // A base URL equal to the list's ProperPath, ignoring case, is the list
                    // itself.
                    if (string.Equals(_destinationList.ProperPath.Trim(), baseUrl.Trim().TrimEnd('/'), StringComparison.InvariantCultureIgnoreCase))
                    {
                        objectType = RemoteObjectType.List;
                        _previousBaseUrl = baseUrl;
                        remoteObject = _destinationList;
                        _previousObjectType = objectType;
                        _previousObject = remoteObject;
                    }
                    else
                    {
                        _previousBaseUrl = baseUrl;
                        // Any other URL is resolved through the list, which sets objectType. Both
                        // the result and its type are cached even when the result is null.
                        remoteObject = _destinationList.GetRemoteObject(baseUrl, ref objectType);
                        _previousObjectType = objectType;
                        _previousObject = remoteObject;
                    }
                }
                else
                {
                    remoteObject = _previousObject;
                    objectType = _previousObjectType;
                }

                // For import rows that target a folder or the list, carry a reference value and
                // don't use CreateNew, the destination becomes the trimmed base URL. The reference
                // text may then widen the action. This runs after UpdateProcess has already chosen
                // the delete option and folder flags from the earlier action.
                if (_taskType == Localization.ImportDocuments)
                {
                    if (objectType == RemoteObjectType.Folder || objectType == RemoteObjectType.List)
                    {
                        if (!String.IsNullOrEmpty(_referenceValue) && _action != ItemActionOptions.CreateNew)
                        {
                            _destinationPath = baseUrl;
                            // For DeleteFolderWithItemsInThatFolderOnly, any action except Delete
                            // becomes UpdateAll, and Delete stays Delete.
                            if (_referenceValue == Localization.DeleteFolderWithItemsInThatFolderOnly)
                            {
                                if (_action != ItemActionOptions.Delete)
                                {
                                    _action = ItemActionOptions.UpdateAll;
                                }
                            }
                            else if (_referenceValue == Localization.FolderOnly)
                            {
                                // For FolderOnly, Delete becomes DeleteAll and every other action
                                // becomes UpdateAll.
                                if (_action == ItemActionOptions.Delete)
                                {
                                    _action = ItemActionOptions.DeleteAll;
                                }
                                else
                                {
                                    _action = ItemActionOptions.UpdateAll;
                                }
                            }
                        }
                    }
                }
            }
            return remoteObject;
        }                       
        #endregion
    }
}
