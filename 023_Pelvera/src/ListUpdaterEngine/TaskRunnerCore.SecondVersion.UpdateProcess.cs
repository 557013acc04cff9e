/*
 * Processes a batch of data rows against a remote destination list, one row per loop pass.
 * UpdateProcess reads each row from the lookup page or the update-items page, depending on the
 * task type. It works out _action, gy and the folder options from the row and the settings, and
 * opens a new site connection only when the row's path leaves the site opened last. It then
 * resolves the target through GetTargetObject and hands it to ProcessTargetObject, which picks a
 * working folder, finds the item by key value and calls ApplyUpdateProcess. The steps share
 * per-row state in fields such as _action, _referenceValue, rowAction, fileLocation, ResultNumber
 * and _actionStatus, so each step relies on the earlier ones having run for the same row.
 * ResolveKeyField sets _referenceField after each site open, and GetTargetObject caches its last
 * path and result across rows in gb, gc and cachedTargetObjectType.
 */
namespace ListUpdaterEngine
{
    using System;
    using System.Data;
    using System.IO;
    using System.Globalization;
    using Pelvera.DocKIT.AllList;
    using Pelvera.DocKIT.AllList.Updating.Model;
    using Pelvera.Windows.Application.Usage;
    using Pelvera.Windows.Application.Text;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.SharePoint.Remoting.RequestManagement;

    #region  TaskRunnerCore 

    public partial class TaskRunnerCore : f , __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// Runs every data row against the destination, one row at a time. Each row is read, its
        /// action and folder options are worked out, the site is reopened only when the row's path
        /// leaves the last site, and then the target object is processed. The loop runs only when
        /// both checks in the opening condition pass. EndUpdateProcess is called once at the end, even when
        /// no row ran.
        /// </summary>
        internal override void UpdateProcess()
        {
            // previousSiteUrl holds the full URL of the list opened last. It is reset to empty
            // after a failed site open and after a missing target in mode ώ, so the next row
            // always forces a fresh open.
            String previousSiteUrl = string.Empty;
            // siteError receives the failure reason from GetList by ref. It is cleared before each
            // open attempt, so a reason from an earlier site is never reported for a later one.
            String siteError = string.Empty;
            // errorMessage is filled only when GetList returns null. It is then used as the
            // remarks for that row.
            String errorMessage = string.Empty;
            
            // Because && short-circuits, BeginUpdateProcess is not called at all when
            // PrepareUpdateProcess returns false.
            if ((  ((PrepareUpdateProcess())) && BeginUpdateProcess()))
            {
                // rowIndex runs from 0 to _importSourceCount - 1 and is passed to ReadPage as its
                // first argument. Only Rows[0] of the table that ReadPage fills is used. With a
                // count of zero the body never runs.
                for (int  rowIndex = 0 ; rowIndex < _importSourceCount ; rowIndex ++ )
                {
                    System.Data.DataRow row = null;
                    // The per-row result fields are cleared before anything is read, so a status,
                    // remarks text or result number left by the previous row does not carry into
                    // this one.
                    _actionDestinationFileVersion = a.y.adh();
                    ResultRemarks = "";
                        _actionStatus = "";
                    ResultNumber = 0;
                    
                    try
                    {
                        // row is set to null inside the try as well. When neither branch below
                        // matches, it stays null and is logged as unreadable. For example, a task
                        // of type a.y.um() without IsBatchFileUsedAsLookupFile matches neither
                        // branch.
                        row = null;
                        if ((_taskType == 
                        a.y.um() && 
                         _taskSettings.IsBatchFileUsedAsLookupFile))
                        {
                            // For the lookup case the reported source is the lookup's
                            // MetadataFile, and the row comes from the lookup's table axl.
                            _actionSource = _taskSettings.Lookup.MetadataFile;
                            _taskSettings.Lookup.ReadPage(rowIndex,1,false);
                            // Rows[0] throws when the page read put no rows into the table. The
                            // catch below turns that into a null row instead of ending the loop.
                            row = _taskSettings.Lookup.axl.Rows[0];
                        }
                        else if ((_taskType == 
                         a.y.ώ() || _taskType == 
                         a.y.Э()))
                        {
                            // For ώ and Э tasks the reported source is the trimmed target library
                            // URL, and the row comes from the update-items table axz.
                            _actionSource = _taskSettings.DestinationSite.TargetLibraryUrl.Trim();
                            _taskSettings.UpdateItems.ReadPage(rowIndex,1,false);
                            row = _taskSettings.UpdateItems.axz.Rows[0];
                        }
                       
                    }
                    catch (System.Exception xs)
                    {
                        // A read failure is logged with the exception message, and row is forced
                        // back to null so that the null branch below handles it in the same way as
                        // a missing row.
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                            a.y.xz(), 
                            "nxZDiZ.ExecUpdateDataSource",
                            xs.Message);
                        row = null;
                    }
                    
                    if ((row==null))
                    {
                        // A null row is only logged with its index. The loop then moves on to the
                        // next index, and no item result is written and no error is counted for
                        // it.
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                            a.y.xz(), 
                            "nxZDiZ.ExecUpdateDataSource",
                            a.y.adj(),
                            rowIndex.ToString());
                    }
                    else if ((!CanProceed))
                    {
                            // When CanProceed is false, the row index is logged and break ends the
                            // whole loop, so every later row is left unprocessed. EndUpdateProcess
                            // still runs after the loop.
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                            a.y.xz(), 
                            "nxZDiZ.ExecUpdateDataSource",
                            a.y.adk(),
                            rowIndex.ToString());
                            break;
                    }
                    else
                    {
                        // _canIncludeInOverallProgress starts false for each row and becomes true
                        // only after ProcessTargetObject returns true. Rows that fail earlier are
                        // therefore left out of overall progress.
                        _canIncludeInOverallProgress = false;
                        _sourceIndex = rowIndex;
                        // fileLocation and B7msN are cleared so that a row without FileLoc or Path
                        // columns does not reuse the previous row's values. In this method only
                        // the a.y.um() branch below fills them, so for ώ and Э tasks they stay
                        // empty here.
                        fileLocation = string.Empty;
                        B7msN = string.Empty;
                        
                        if ((_taskType == a.y.um())) 
                        {
                                try
                                {
                                    // _referenceColumnDisplayName is taken from the settings again
                                    // for every row. After a site opens it may be replaced by the
                                    // display name of the resolved _referenceField.
                                    _referenceColumnDisplayName = _taskSettings.Metadata.ReferenceColumn;
                                    actionColumnName = _taskSettings.Metadata.ActionColumn;
                                    attachmentColumn = _taskSettings.Metadata.AttachmentColumn;

                                    // Columns.IndexOf returns -1 for a missing column, so each
                                    // optional column is read only when present. A DBNull cell
                                    // becomes an empty string rather than the text of DBNull.
                                    if (row.Table.Columns.IndexOf("Path") != -1)
                                    {
                                        B7msN = (DBNull.Value.Equals(row["Path"])) ? "" : row["Path"].ToString();
                                    }
                                    if (row.Table.Columns.IndexOf("FileLoc") != -1)
                                    {
                                        fileLocation = (DBNull.Value.Equals(row["FileLoc"])) ? "" : row["FileLoc"].ToString();
                                    }

                                    // The reference value is read only when the reference option
                                    // is on. When it is off, both _referenceValue and _actionReferenceValue are cleared, so
                                    // nothing from the previous row stays in them.
                                    if (_taskSettings.Metadata.ReferenceOption)
                                    {
                                        _actionReferenceValue = string.Empty;
                                        if ( row.Table.Columns.IndexOf(_referenceColumnDisplayName) != -1)
                                        {
                                            // The same text goes into both fields. Later,
                                            // _referenceValue is also read as a folder-handling
                                            // choice and is passed to hv to form the key value for
                                            // the item lookup.
                                            _referenceValue = (DBNull.Value.Equals(row[_referenceColumnDisplayName])) ? "" : row[_referenceColumnDisplayName].ToString();
                                            _actionReferenceValue = _referenceValue;
                                        }
                                    }
                                    else
                                    {
                                        _referenceValue = "";
                                        _actionReferenceValue = "";
                                    }

                                    // When the action or attachment column is absent, rowAction or
                                    // rowAttachment keeps whatever the previous row set, because neither
                                    // is reset for each row here.
                                    if (_taskSettings.Metadata.MixedActionOption)
                                    {
                                        if (row.Table.Columns.IndexOf(actionColumnName) != -1)
                                        {
                                            rowAction = (DBNull.Value.Equals(row[actionColumnName])) ? "" : row[actionColumnName].ToString();                                        
                                        }
                                    }
                                    
                                    if (_taskSettings.Metadata.AttachmentOption)
                                    {
                                        if (row.Table.Columns.IndexOf(attachmentColumn) != -1)
                                        {
                                            rowAttachment = (DBNull.Value.Equals(row[attachmentColumn])) ? "" : row[attachmentColumn].ToString();                                        
                                        }
                                    }
                                }
                                catch (System.Exception xs)
                                {
                                    // A failure while reading these columns is logged but does not
                                    // stop the row. The row goes on with whatever fields were set
                                    // before the exception.
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                        a.y.xz(), 
                                        "nxZDiZ.ExecUpdateDataSource",
                                        "Error On Reading Row Data for Path And FileLoc / Extra Field Columns : ",
                                        xs.Message);
                                }
                     
                                try
                                {
                                    
                                    if (_taskSettings.Metadata.MixedActionOption)
                                    {
                                        // In mixed-action mode VersionSuppressRequired is reset to
                                        // false for every row, and only the minor-version cases
                                        // set it to true again, so the flag does not carry over
                                        // between rows in this mode. Outside this mode it is not
                                        // touched here.
                                        _taskSettings.FileOptions.VersionSuppressRequired=false;
                                        // An empty action cell leaves _action as it was, so the row
                                        // runs with the previous row's action.
                                        if (!string.IsNullOrEmpty(rowAction))
                                        {
                                        // ToLower makes the match ignore case, but the text must
                                        // otherwise match a case exactly, including spaces and
                                        // parentheses. For example, 'Retag All (Update Tag)' maps
                                        // to Update, while 'retag all' without the suffix falls to
                                        // default and gives None.
                                        switch (rowAction.ToLower())
                                        {    
                                            case "retag":
                                            case "retag selected (update tag)":
                                            case "retag all (update tag)":
                                                    _action = ItemActionOptions.Update;
                                                    break;
                                            case "retag na":
                                            case "retag and transfer binary":
                                                    _action = ItemActionOptions.UpdateOrCreate;
                                                    break;
                                            case "create new":
                                            case "new":
                                            case "create new only":
                                                    _action = ItemActionOptions.CreateNew;
                                                    break;
                                            case "add new version":
                                            case "add one version":
                                                    _action = ItemActionOptions.OverwriteItem;
                                                    break;
                                            // Minor-version rows use the plain Update action. They
                                            // differ from other updates only through
                                            // VersionSuppressRequired being true.
                                            case "add new minor version":
                                            case "save as minor version":
                                                _action = ItemActionOptions.Update;
                                                _taskSettings.FileOptions.VersionSuppressRequired=true;
                                                break;
                                            case "delete":
                                                    _action = ItemActionOptions.Delete;
                                                    break;
                                            case "delete attachments":
                                                    _action = ItemActionOptions.DeleteAttachments;
                                                    break;
                                            // Unlisted text, such as a misspelled action, sets
                                            // None rather than keeping the previous row's action.
                                            default:
                                                    _action = ItemActionOptions.None;
                                                    break;
                                        }
                                        }
                                    }
                                    else
                                    {
                                    // Without mixed actions, the action comes from the task-wide
                                    // ItemAction setting, so every a.y.um() row starts with the
                                    // same action. GetTargetObject may later widen it for list or
                                    // folder targets.
                                    switch(_taskSettings.Metadata.ItemAction)
                                    {
                                            case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.CreateNew:
                                                _action = ItemActionOptions.CreateNew;
                                                break;
                                            case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.UpdateOrCreate:
                                                _action = ItemActionOptions.UpdateOrCreate;
                                                break;
                                            case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.OverwriteItem:
                                                _action = ItemActionOptions.OverwriteItem;
                                                break;
                                            // OverwriteVersion has no matching case in the per-row
                                            // text mapping above. Here it is run as Update.
                                            case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.OverwriteVersion:
                                                _action = ItemActionOptions.Update;
                                                break;
                                            case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.Delete:
                                                _action = ItemActionOptions.Delete;
                                                break;
                                            default:
                                                // Any ItemAction value not listed above, such as
                                                // Update or None, is logged and replaced by the
                                                // common action type from GetActionType.
                                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                                a.y.xz(), 
                                                "nxZDiZ.ExecUpdateDataSource",
                                                "Unable to Read 'Action Option' Value From Model, " +
                                                "Action Option will Read from Common Property 'Action' Instead");
                                                switch (_taskSettings.GetActionType())
                                                {
                                                    case BaseActionType.Continue :
                                                        _action = ItemActionOptions.Update;
                                                        break;
                                                    case BaseActionType.Delete :
                                                        _action = ItemActionOptions.Delete;
                                                        break;
                                                    default :
                                                        // Any common action type other than Continue or
                                                        // Delete leaves _action as None, and a second log
                                                        // entry is written.
                                                        _action = ItemActionOptions.None;
                                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                                        a.y.xz(), 
                                                        "nxZDiZ.ExecUpdateDataSource",
                                                        "Action Option Value Obtained from Common Property 'Action'");
                                                        break;
                                                }
                                                break;
                                  }
                                    }
                                }
                                catch (System.Exception xs)
                                {
                                    // If working out the action throws, _action keeps whatever
                                    // value it held before, and the row continues with it.
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                        a.y.xz(), 
                                        "nxZDiZ.ExecUpdateDataSource",
                                        "Action Option Read Error, Reason(s) : ",
                                        xs.Message);
                                }
                        }
                        else if (_taskType == a.y.ώ() || _taskType == a.y.Э() )
                        {
                                // Only the exact, case-sensitive text 'Delete' selects a delete
                                // action. Any other value, including an empty or DBNull cell,
                                // gives UpdateAll.
                                rowAction = (DBNull.Value.Equals(row["Action"])) ? "" : row["Action"].ToString();
                                if (rowAction=="Delete" )
                                {
                                    if (ZISES)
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
                            // In mode ώ, gy is set only for delete actions. For a non-delete
                            // action neither gy nor the folder options are changed here, so they
                            // keep their earlier values.
                            if (_taskType == a.y.ώ())
                            {
                                if ((_action == ItemActionOptions.Delete || _action == ItemActionOptions.DeleteAll))
                                {
                                    gy = FolderDeleteOption.DeleteFolderItemsInstantly;
                                }
                            }
                            else 
                            { 
                                // In the other modes the reference text _referenceValue doubles as the
                                // folder-handling choice. For delete actions it picks gy, and an
                                // unknown value falls back to deleting folder items at once.
                                if ((_action == ItemActionOptions.Delete || _action == ItemActionOptions.DeleteAll))
                                {
                                    if (_referenceValue=="Delete Folder Items Instantly")
                                    {
                                        gy = FolderDeleteOption.DeleteFolderItemsInstantly;
                                    }
                                    else if (_referenceValue=="Delete Folder Items Later")
                                    {
                                        gy = FolderDeleteOption.DeleteTopLevelItemsOnly;
                                    }
                                    else if (_referenceValue=="Delete Top-Level Non-Folder Items")
                                    {
                                        gy = FolderDeleteOption.DeleteFolderItems;
                                    }
                                    else if (_referenceValue=="Delete Item but Keep Folders Intact")
                                    {
                                        gy = FolderDeleteOption.DeleteItemButKeepFoldersIntact;
                                    }
                                    else
                                    {
                                        gy = FolderDeleteOption.DeleteFolderItemsInstantly;
                                    }
                                }
                                else if (_referenceValue=="Delete Folder Items Instantly")
                                {
                                    // For actions that do not delete, the same four texts set the
                                    // four FolderOptions flags instead of gy. This choice and the
                                    // final else both switch on all folders and folder items, so
                                    // an empty or unknown _referenceValue behaves like 'Delete
                                    // Folder Items Instantly'.
                                    _taskSettings.FolderOptions.ProcessAllFolders = true;
                                    _taskSettings.FolderOptions.ProcessFolderItems = true;
                                    _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = false;
                                    _taskSettings.FolderOptions.ProcessTopLevelOnly = false;
                                }
                                else if (_referenceValue=="Delete Folder Items Later")
                                {
                                    // This choice restricts processing to the top level and
                                    // switches off both folder traversal and folder items.
                                    _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = true;
                                    _taskSettings.FolderOptions.ProcessTopLevelOnly = true;
                                    _taskSettings.FolderOptions.ProcessAllFolders = false;
                                    _taskSettings.FolderOptions.ProcessFolderItems = false;
                                }
                                else if (_referenceValue=="Delete Top-Level Non-Folder Items")
                                {
                                    // This choice processes all folders but leaves folder items
                                    // off.
                                    _taskSettings.FolderOptions.ProcessAllFolders = true;
                                    _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = false;
                                    _taskSettings.FolderOptions.ProcessTopLevelOnly = false;
                                    _taskSettings.FolderOptions.ProcessFolderItems = false;
                                }
                                else if (_referenceValue=="Delete Item but Keep Folders Intact")
                                {
                                    // This choice leaves only ProcessFolderItems on.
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
                        catch (System.Exception xs)
                        {
                            // A failure here can leave gy or the folder options partly set. It is
                            // logged, and the row still goes on to the path step.
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                a.y.xz(), 
                                "nxZDiZ.ExecUpdateDataSource",
                                "Folder Options Read Error, Reason(s) : ",
                                xs.Message);
                        }
                        
                        try
                        {
                            // Reading row["Path"] throws when the column is absent. That failure
                            // is logged and the row is skipped.
                            _destinationPath = (DBNull.Value.Equals(row["Path"])) ? "" : row["Path"].ToString();
                            // UnescapeDataString turns the raw path into the form used for the site and target
                            // matching below.
                            _destinationPath = UnescapeDataString(_destinationPath);
                            // _actionBaseUrl and _actionDestination are set before the empty check
                            // so that UpdateImportProcessUI shows this row's path even when the
                            // row is skipped next.
                            _actionBaseUrl = _destinationPath;
                            _actionDestination = _destinationPath;
                            UpdateImportProcessUI();
                            
                            // An empty path, including a DBNull cell turned into an empty string
                            // above, is logged with the row index, and the row is skipped without
                            // writing an item result or counting an error.
                            if ((DBNull.Value.Equals(_destinationPath) || (string.IsNullOrEmpty(_destinationPath))))
                            {
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                a.y.xz(), 
                                "nxZDiZ.ExecUpdateDataSource",
                                a.y.aeg(),
                                rowIndex.ToString());                                
                                continue;
                            }
                        }
                        catch (System.Exception xs)
                        {
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                a.y.xz(), 
                                "nxZDiZ.ExecUpdateDataSource",
                                "Error On Reading Row Data for Path, ",
                                xs.Message);
                            // A path read failure also skips the row without writing an item
                            // result.
                            continue;
                        }
                        
                        // _actionDestination and _actionBaseUrl are set to the row's path again here.
                        _actionName = a.y.aei();
                        _actionDestination = _destinationPath;
                        _actionBaseUrl = _destinationPath;

                        // A site is opened when none is open yet. It is also opened when the path
                        // neither equals previousSiteUrl (ignoring case) nor matches the IsLike
                        // pattern built from previousSiteUrl plus a.y.aej(), with both sides in
                        // lower case. For example, a row whose path equals the open list URL in a
                        // different letter case reuses the open site.
                        if ((previousSiteUrl == string.Empty || ((string.Compare(previousSiteUrl, _destinationPath, true, CultureInfo.InvariantCulture) != 0)
                            && (!Pelvera.Windows.Application.Text.StringFormat.IsLike(_destinationPath.ToLower(), previousSiteUrl.ToLower() + a.y.aej())))))
                        {
                            // siteError is cleared before each attempt, so only a reason from this
                            // attempt can be shown.
                            siteError = string.Empty;
                            try
                            {
                                // The earlier site object is finished with UpdateListFieldDefinitions and disposed
                                // before the next one opens, so only one site object is held at a
                                // time.
                                if (_destinationList != null)
                                {
                                    UpdateListFieldDefinitions(_listCache,_destinationCredentials);                                                 
                                    _destinationList.Dispose();
                                    _destinationList = null;
                                }
                                // ShowServerBusy(false) after this try is reached only when the
                                // site opens and a key field is found. The failure paths inside
                                // leave with continue before that call.
                                TaskRunnerEventSource.ShowServerBusy(true);
                                UpdateImportProcessUI();
                                // A new connection object is created for each site switch. It uses
                                // the destination credentials, the value from GetRequestParity,
                                // _authentication and the destination provider.
                                _destinationRequestManager = new RemoteConnection.WebConnection(
                                    _destinationCredentials
                                    , GetRequestParity(), _authentication 
                                    , _taskSettings.DestinationSite.Provider, null);
                                    // The client object model choice is set on the connection
                                    // before the connection is handed to GetList.
                                    _destinationRequestManager.UseClientObjectModel(_taskSettings.DestinationSite.UseCsomApi);
                                    
                                    // GetList opens the site for the path. On failure it returns
                                    // null and may put a reason into siteError.
                                    _destinationList = GetList(_destinationPath,_destinationRequestManager,ref siteError);
                                    if ((_destinationList != null))
                                    {
                                        // Mode ώ resolves the key field straight away. The other
                                        // modes run CheckMetadataRules first and call PrepareCustomMetadataRuleTableStructure only when _prepareInternalRuleError is
                                        // still empty after it.
                                        if (_taskType == a.y.ώ())
                                        {
                                            GatherDestinationListInformation(_destinationList);
                                            PrepareCustomMetadataRuleTableStructure();
                                            ResolveKeyField();
                                        }
                                        else 
                                        {
                                            // _prepareInternalRuleError is cleared first. An error
                                            // recorded for an earlier site therefore cannot stop
                                            // PrepareCustomMetadataRuleTableStructure from running
                                            // for this one.
                                            _prepareInternalRuleError = "";
                                            GatherDestinationListInformation(_destinationList);
                                            CheckMetadataRules();
                                            if (string.IsNullOrEmpty(_prepareInternalRuleError) )
                                            {
                                                PrepareCustomMetadataRuleTableStructure();
                                            }
                                            // ResolveKeyField sets _referenceField to null before
                                            // its lookup, so a field from the previous site is
                                            // never kept.
                                            ResolveKeyField();
                                            // For any action other than CreateNew, the key field
                                            // must match the reference column _referenceColumnDisplayName. When it does not
                                            // match, it is looked up again by name through GetReferenceField.
                                            if ((_action != ItemActionOptions.CreateNew))
                                            {
                                                // The display names are compared ignoring case in
                                                // the invariant culture, and a null _referenceField
                                                // always counts as a mismatch.
                                                if ((_referenceField == null || string.Compare(_referenceColumnDisplayName, _referenceField.GetDisplayName(), true, CultureInfo.InvariantCulture) != 0))
                                                {
                                                    // This special case applies when the key field's
                                                    // internal name is 'Reference' and the configured
                                                    // column is 'reference column' in any case.
                                                    // _referenceField is then kept as it is, and
                                                    // ReferenceOption is switched off in the task
                                                    // settings. From the next row on, the reference
                                                    // value is therefore cleared rather than read.
                                                    if ((_referenceField != null && _referenceField.GetInternalName() == "Reference" && string.Compare(_referenceColumnDisplayName, "reference column", true, CultureInfo.InvariantCulture) == 0))
                                                    {
                                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                                        a.y.xz(), 
                                                        "nxZDiZ.ExecUpdateDataSource",
                                                        "No Reference Column Found and Duplicate Test Option was Set to Reference" );
                                                        _taskSettings.Metadata.ReferenceOption = false;
                                                    }
                                                    else
                                                    {
                                                        // If this lookup yields null, the row is reported
                                                        // below as -700.
                                                        _referenceField = GetReferenceField(_referenceColumnDisplayName);
                                                    }
                                                }
                                            }
                                        }
                                        
                                        if ((_referenceField != null))
                                        {
                                            // The display name is taken back from the field, so
                                            // later rows compare against the list's own spelling.
                                            // gw takes the field's internal name.
                                            _referenceColumnDisplayName = _referenceField.GetDisplayName();
                                            gw = _referenceField.GetInternalName();
                                            if ((_referenceField.__ncf41e033f3c781e2bc94b62d()))
                                            {
                                                _referenceField.ProcessOptionCXBXTV(cn);
                                            }
                                        }
                                        else
                                        {
                                            // Without a key field the row cannot be matched, so it
                                            // is written with -700 and counted in _fileErrors.
                                            // previousSiteUrl is not updated at this point, so the
                                            // next row opens the site again.
                                            ResultNumber = -700;
                                            ResultRemarks = "";
                                            _actionStatus = "There was encountered a problem in reading column on the list. Verify that the column is present and it's internal name is correct.";
                                            _fileErrors++;
                                            WriteItemResult();
                                            TrackListItemProcessCount();
                                            continue;
                                        }
                                        
                                        CacheList();
                                        // previousSiteUrl takes the list's full URL, not the row
                                        // path. Later rows whose paths lie under the same list
                                        // then pass the reuse test above.
                                        previousSiteUrl = _destinationList.GetFullUrl(); // To Remember Url
                                        _actionBaseUrl = _destinationList.GetFullUrl();
                                        UpdateExportLibrarySettings(_destinationList);
                                        _actionDestination = _destinationPath;
                                        // The result fields are cleared again, so this row starts
                                        // its own result with the same empty values it had at the
                                        // top of the loop.
                                        _actionDestinationFileVersion = a.y.adh();
                                        ResultRemarks = "";
                                        _actionStatus = "";
                                        ResultNumber = 0;
                                        SerializeLibrarySettings();
                                        jd();
                                    }
                                    else
                                    {
                                        // A null site gets a fallback reason when GetList gave
                                        // none, so the status never shows an empty error.
                                        errorMessage = string.IsNullOrEmpty(siteError) ? "Unable to Ascertain Reason that led to Failure" : siteError;
                                        previousSiteUrl = string.Empty;
                                        ResultNumber = -700;
                                        ResultRemarks = errorMessage;
                                        _actionStatus = "Site or Folder not Found";
                                        _fileErrors++;
                                        TrackListItemProcessCount();
                                        WriteItemResult();
                                        continue;
                                    }
                            }
                            catch (System.Exception xs)
                            {
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                a.y.xz(), 
                                "nxZDiZ.ExecUpdateDataSource",
                                a.y.aep(),
                                xs.Message);                                                           
                                // Any exception while opening the site is handled like a missing
                                // site. The row is marked -700, counted in _fileErrors, and skipped.
                                previousSiteUrl = string.Empty;
                                ResultNumber = -700;
                                ResultRemarks = xs.Message;
                                _actionStatus = "Site or Folder not Found";                                
                                _fileErrors++;
                                TrackListItemProcessCount();
                                WriteItemResult();
                                continue;
                            }
                            TaskRunnerEventSource.ShowServerBusy(false);
                        }
                        // GetTargetObject returns the list, a folder, an item or null, and sets fm
                        // to the kind by ref. When _destinationList is null, fm keeps its previous
                        // value.
                        fl = GetTargetObject(_destinationPath,row,ref fm);
                        if ((fl == null))
                        {
                            // if folder not exists then fl will be null
                            if ((_taskType == a.y.ώ()))
                            {
                                // A mode ώ row without a target is written with -700 but is not
                                // counted in _fileErrors. previousSiteUrl is cleared, so the next
                                // row opens the site again.
                                previousSiteUrl = string.Empty;
                                ResultNumber = -700;
                                ResultRemarks = "Unable to create Folders on Destination because Action was set to Delete ";
                                _actionStatus = "Target Folder does not Exist For Deletion";
                                WriteItemResult();
                                continue;
                            }
                            else if ((_action == ItemActionOptions.CreateNew || _action == ItemActionOptions.UpdateOrCreate  || _action == ItemActionOptions.OverwriteItem || axc) )
                            {
                                // Folders are created only for CreateNew, UpdateOrCreate or
                                // OverwriteItem, or when axc is true. For other actions fl stays
                                // null, and the row goes on to the checks below.
                                string folderUrl = string.Empty;
                                // When the list sits at server-relative '/', the folder URL is the
                                // part of the path after the web URL. Otherwise it is the list's
                                // root folder followed by the part of the path after the list's
                                // full URL. For example, with a list full URL L and a path L +
                                // "/A/B", "/A/B" is appended to GetRootFolder().
                                if (string.Equals(_destinationList.GetServerRelativePath(), "/", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    folderUrl = _destinationPath.Substring(_destinationList.GetWeb().GetObjectUrl().Length);
                                }
                                else
                                {
                                    folderUrl =  _destinationList.GetRootFolder() + _destinationPath.Substring(_destinationList.GetFullUrl().Length);
                                }
                                // Cutting at the last '/' removes one trailing slash. For example,
                                // 'Docs/A/B/' becomes 'Docs/A/B'.
                                if (folderUrl.EndsWith("/"))
                                {
                                    folderUrl = folderUrl.Substring(0,folderUrl.LastIndexOf("/"));
                                }
                                // The returned folder is used without a null check, and
                                // ObjectExists decides whether it has to be created. When the
                                // folder already exists, fl and fm stay as GetTargetObject set
                                // them.
                                RemoteSiteModel.LibraryFolder folder = _destinationList.Ifpm9(folderUrl);
                                if (!folder.ObjectExists()) // if not avail then create
                                {
                                    // When CreateUnavailableFolders is off, nothing is created and
                                    // fl stays null.
                                    if ((_taskSettings.FolderOptions.CreateUnavailableFolders) ) 
                                    {
                                        if (!(jo(ref folder )))
                                        {
                                            ResultNumber = -2;
                                            ResultRemarks = "Unable to Create Folders along the Specified Path";
                                            _actionStatus = "Folders not Available in Path";
                                            WriteItemResult();                                           
                                            folder.Dispose();
                                            folder = null;
                                            continue;
                                        }
                                        // The created folder is stored in gc because
                                        // ApplyUpdateProcess does not dispose a folder that is the
                                        // same object as gc. fl and fm then point to it for
                                        // ProcessTargetObject.
                                        gc = folder;
                                        cachedTargetObjectType = RemoteObjectType.SourceFolder;        
                                        fl = folder;
                                        fm = RemoteObjectType.SourceFolder;
                                    }
                                }
                            }
                        }
                        
                        // A.y.um() task whose target is still null ends the row with -2. This is
                        // the last step of the row, so no continue is needed.
                        if (_taskType == a.y.um() && fl == null)
                        {
                            ResultNumber = -2;
                            ResultRemarks = "Unable to create Folders on Destination because Action was set to Delete ";
                            _actionStatus = "Target Folder does not Exist For Deletion";
                            WriteItemResult();
                        }
                        else if (ProcessTargetObject(fl,fm))
                        {
                            try
                            {
                                // updateResult is set by ProcessTargetObject just before it
                                // returns true, so here it always reflects this row.
                                if (updateResult == UpdateResult.Complete ||  updateResult == UpdateResult.DoneWithoutReport )
                                {
                                    // DoneWithoutReport with failedCount above zero is reported as
                                    // completed with errors, and not as success.
                                    if (failedCount > 0 && updateResult == UpdateResult.DoneWithoutReport)
                                    {
                                        _actionStatus = "Completed With Errors";
                                    }
                                    else
                                    {
                                        _actionStatus = "Completed Successfully";
                                    }
                                }
                                else if (updateResult == UpdateResult.CouldntContinue ) 
                                {
                                    _actionStatus = "Completed With Errors";
                                }
                                else if (updateResult == UpdateResult.InCompleteByEvalLimit ) 
                                {
                                    _actionStatus = "Job InComplete.. Evaluation Period Expired";
                                }
                                else if (updateResult == UpdateResult.InCompleteByCancellation ) 
                                {
                                    _actionStatus = "Job InComplete.. Interrupted By User";
                                }
                                
                                // fy grows by one for each row whose ProcessTargetObject returned
                                // true, whatever its updateResult. currentStepPercent is set to
                                // 100 before the progress UI is refreshed.
                                _canIncludeInOverallProgress = true;
                                currentStepPercent = 100;
                                fy++;
                                UpdateImportProcessUI();
                                TrackListItemProcessCount();
                                // An evaluation-limit or cancellation result stops the whole loop
                                // after this row's progress is recorded. A CouldntContinue result
                                // does not stop it.
                                if ( updateResult == UpdateResult.InCompleteByEvalLimit || updateResult == UpdateResult.InCompleteByCancellation)
                                {
                                    break;    
                                }
                            }
                            catch (System.Exception xs)
                            {
                    
                            // A failure while reporting the result is only logged, and the loop
                            // continues with the next row.
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                            a.y.xz(), 
                            "nxZDiZ.ExecUpdateDataSource",
                            "Problem in Completing Write OP, Reason(s) : ",
                            xs.Message);                            
                            
                            }
                        }
                     }   
                }
            }
            // EndUpdateProcess runs after a break as well as after the last row.
            EndUpdateProcess();
        }
        
        #region  Utility  Methods
		
		/// <summary>
		/// Sets _referenceField to null and then looks for a key field on _destinationList. When
		/// __n44743630dc4ac83e8f128480() returns 1, only the field called 'Reference' is tried.
		/// Otherwise the name from a.y.tv() is tried, then the name from a.y.adf(). If every lookup
		/// finds nothing, or an exception is logged, _referenceField stays null, and UpdateProcess
		/// then reports the row as -700 unless GetReferenceField finds a field.
		/// </summary>
		private void ResolveKeyField()
        {
            try
            {
                _referenceField = null;
                if (_destinationList.__n44743630dc4ac83e8f128480() == 1)
                {
                    _referenceField = _destinationList.GetListFields().GetByInternalNameOrTitle("Reference"); 
                }
                else
                {
                    _referenceField = _destinationList.GetListFields().GetByInternalNameOrTitle(a.y.tv());
                    // The second name is tried only when the first lookup finds nothing.
                    if ((_referenceField == null))
                    {
                        _referenceField = _destinationList.GetListFields().GetByInternalNameOrTitle(a.y.adf());
                    }
                }
            }
            catch(System.Exception xs)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    a.y.xz(),
                    "nxZDiZ.j8osm.lksValList",
                    xs.Message);
            }
        }
        
        /// <summary>
        /// Resolves a row path to a list, folder or item on the open site. The last path and its
        /// result are cached in gb, gc and cachedTargetObjectType, so repeated rows do not query again. A path equal
        /// to the site URL, ignoring case and trailing slashes, resolves to the list itself.
        /// </summary>
        private object GetTargetObject(String path, DataRow row,ref Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType remoteObjectType)
        {
            object result = null;
            // Spaces and every trailing '/' are removed, so 'X/' and 'X//' are both cached and
            // compared as 'X'.
            string targetPath = path.Trim();
            targetPath = targetPath.TrimEnd("/".ToCharArray());

            if ((_destinationList != null))
            {
                // remoteObjectType is reset to Unknown only when a site is open. Otherwise the
                // caller's value is left unchanged and null is returned.
                remoteObjectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Unknown;
                // The cached path in gb is compared ignoring case, so paths that differ only in
                // letter case reuse the cached object and its type without a new lookup.
                if ((gb == string.Empty || string.Compare(gb,targetPath,true, CultureInfo.InvariantCulture) != 0))
                {
                    // A path equal to the list's full URL returns _destinationList itself, with no
                    // remote lookup.
                    if ((string.Equals(_destinationList.GetFullUrl().Trim(), targetPath.Trim().TrimEnd("/".ToCharArray()), StringComparison.InvariantCultureIgnoreCase)))
                    {
                        remoteObjectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.SourceList;
                        gb = targetPath;
                        result = _destinationList;
                        cachedTargetObjectType = remoteObjectType;
                        gc = result;
                    }
                    else
                    {
                        gb = targetPath;
                        // Any other path is resolved by GetObjectAtUrl, which also sets
                        // remoteObjectType. Its result is cached in gc under gb even when it is
                        // null, so repeating the same path returns null from the cache.
                        result = _destinationList.GetObjectAtUrl(targetPath,ref remoteObjectType);  
                        cachedTargetObjectType = remoteObjectType;
                        gc = result;
                    }
                }
                else
                {
                    result = gc;
                    remoteObjectType = cachedTargetObjectType;
                }

                // In mode um a list or folder target can widen the action. "Delete Folder Items
                // Later" turns any action except Delete into UpdateAll. The value "r, ar" turns
                // Delete into DeleteAll and anything else into UpdateAll. _destinationPath is also set to the
                // trimmed path.
                if ((_taskType == a.y.um()))
                {
                    // The check uses the type from this call or from the cache, so the widening
                    // also applies to rows that hit the cache.
                    if (remoteObjectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.SourceList || remoteObjectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.SourceFolder  )
                    {
                        if (!string.IsNullOrEmpty(_referenceValue) && _action != ItemActionOptions.CreateNew)
                        {
                            _destinationPath = targetPath;
                            if (_referenceValue == "Delete Folder Items Later")
                            {
                                if (_action != ItemActionOptions.Delete)
                                {
                                    _action = ItemActionOptions.UpdateAll;
                                }
                            }
                            else if (_referenceValue == "r, ar")
                            {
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
            
            return result;
        }
        
        /// <summary>
        /// For an existing folder, replaces returnValue with the result of
        /// __ndf5894248ff3adc33abd630f() and sets targetObjectType to TargetFolderItem. For a null
        /// or missing folder both refs stay unchanged. It returns true in every case, including
        /// after a logged exception.
        /// </summary>
        private bool ResolveFolderItem(RemoteSiteModel.LibraryFolder folder, ref object returnValue, ref Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType targetObjectType)
        {
            try
            {
                if ((folder != null && folder.ObjectExists()))
                {
                    returnValue = folder.__ndf5894248ff3adc33abd630f();                   
                    targetObjectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.TargetFolderItem;
                }
                
            }
            catch(System.Exception xs)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    a.y.xz(),
                    "nxZDiZ.j8osm.rQvD9Z1",
                    xs.Message);
            }
            return true;
        }
        
        /// <summary>
        /// Finds the folder that belongs to the target and, when the row gives FileLoc, moves to a
        /// subfolder under it. It then finds the item by key value and runs the update. It returns
        /// false only when that subfolder cannot be created. Otherwise it sets updateResult and returns
        /// true.
        /// </summary>
        internal bool ProcessTargetObject(object targetResult, Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType remoteObjectType)
        {
            Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType objectType = remoteObjectType;
            object result = null;
		  	RemoteSiteModel.LibraryFolder folder = null;

            // _actionReferenceValue is copied from _referenceValue so that the reported reference
            // is the value used for the key lookup below.
            _actionReferenceValue = _referenceValue;
					// A target of any other kind leaves folder null, and the row is then reported
					// as a missing folder.
					if (objectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.SourceList )
					{            
						// A list target starts at its root folder, and an item target starts at
						// the root folder of the item's list. _actionBaseUrl follows the chosen
						// folder's URL.
						RemoteSiteModel.SiteList list = targetResult as RemoteSiteModel.SiteList;	
						folder = list.RootFolder();         
                        _actionBaseUrl = folder.GetFullUrl();
					}
					else if (objectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.SourceFolder )
					{            
						folder = targetResult as RemoteSiteModel.LibraryFolder;	
						_actionBaseUrl = folder.GetFullUrl();
					}	
					else if (objectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.TargetFolderItem )
					{            
						RemoteSiteModel.ExportItem item = targetResult as RemoteSiteModel.ExportItem;	
						folder = item.GetList().RootFolder();					
					    _actionBaseUrl = folder.GetFullUrl();
            }

					if (folder == null)
					{
						// ApplyUpdateProcess with Unknown writes the -702 missing-folder result
						// before false is returned. In UpdateProcess a false return skips the
						// completion block, so the row is not added to overall progress.
						ApplyUpdateProcess(Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Unknown, null);
						return false;
					}

					if (!string.IsNullOrEmpty(fileLocation))
					{
						String subFolderUrl = string.Empty;

						// FileLoc is joined to the folder's relative URL with '/'. For example, a
						// RelativeUrl of 'Docs' and a FileLoc of 'A/B' give 'Docs/A/B'.
						subFolderUrl = string.Concat(folder.RelativeUrl, "/", fileLocation);                               
						folder = _destinationList.Ifpm9(subFolderUrl);
						// A missing subfolder is passed to jo by ref. When jo returns true,
						// processing goes on with the folder as jo left it.
						if ((!folder.ObjectExists()))
						{
							if ((!jo(ref folder)))
							{
								ResultNumber = -2;
								ResultRemarks = a.y.acz();
								_actionStatus = "Folders not Available in Path";
								WriteItemResult();                        
								folder.Dispose();
								folder = null;
								return false;
							}
						}                
					}    
                                                					
                    // In mode ώ the target itself is used with its incoming type. The other modes
                    // look up the item inside the folder with the key value that hv forms from
                    // _referenceField and _referenceValue, and vcnxQZ sets objectType.
                    if (_taskType == a.y.ώ())
                    {
                        result = targetResult;
                    }
                    else
                    {
                        objectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Unknown;        
                        String fieldValue = hv(_referenceField,_referenceValue);                    
                        result = folder.vcnxQZ(fieldValue, ref objectType, Pelvera.SharePoint.Remoting.SPViewScope.Default);
                    }
                    
                    // When the lookup found nothing (Unknown), or the action is CreateNew,
                    // ResolveFolderItem may swap in the folder's own item as TargetFolderItem. It
                    // does so only when the folder exists. Otherwise Unknown stays, and
                    // ApplyUpdateProcess reports -702.
                    if (objectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Unknown || 
                        _action == ItemActionOptions.CreateNew)
                    {
                        ResolveFolderItem(folder,ref result,ref objectType);
                    }
                    ApplyUpdateProcess(objectType,result);
                   
                    // The first matching test wins: aww false gives CouldntContinue, then awx true
                    // gives InCompleteByCancellation, then CanAllowFileImport false gives
                    // InCompleteByEvalLimit, and Complete otherwise. A row with aww false and awx
                    // true therefore reports CouldntContinue and does not stop the loop.
                    if ((!aww ))
                    {
                        updateResult = UpdateResult.CouldntContinue;
                    }
                    else if (awx)
                    {
                        updateResult = UpdateResult.InCompleteByCancellation;
                    }
                    else if (!EvalRestrictor.CanAllowFileImport)
                    {
                        updateResult = UpdateResult.InCompleteByEvalLimit;
                    }
                    else
                    {
                        updateResult = UpdateResult.Complete;
                    }
                    return true;
            
        }
        
        /// <summary>
        /// Sends the action to the folder handler for lists and folders, or to the item handler for
        /// single items. The object passed in is disposed afterwards unless it is the cached target. An Unknown target is reported
        /// as a missing folder with code -702.
        /// </summary>
        private void ApplyUpdateProcess(Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType remoteObjectType, object targetResult)
        {
			RemoteSiteModel.ExportItem item = null;
		
            try
            {
            	if (remoteObjectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.SourceList || remoteObjectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.SourceFolder  )
                {
                    // For a list, the root folder is fetched from _destinationList. For a folder,
                    // the object passed in is used.
                    RemoteSiteModel.LibraryFolder folder = remoteObjectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.SourceList ? _destinationList.RootFolder() : (targetResult as RemoteSiteModel.LibraryFolder );
                    jp( _action,folder,true,true);                        
                    // The ReferenceEquals test keeps the cached target gc usable for later rows
                    // that hit the GetTargetObject cache.
                    if (folder != null && !object.ReferenceEquals(folder, gc))
                    {
                        folder.Dispose();
                        folder = null; 
                    }
                }
                else if ( remoteObjectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.TargetFolderItem) 
                {
                    item = targetResult as RemoteSiteModel.ExportItem;
                    SLnl6Z(_action,item,_destinationPath);                                              
                    
                    if (item != null)
                    {
                        item.Dispose();
                        item = null; 
                    }
                }
                else if ( remoteObjectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Unknown )
                {
                    // -702 is used only for this Unknown case. The -700 and -2 codes in
                    // UpdateProcess cover site, key-field and folder-creation failures.
                    ResultNumber = -702;
                    ResultRemarks = "Target Folder Not Found on Destination. Use Options To Specify Unavailable Folders to be Created";
                    _actionStatus = "Folder not Available on Destination";
                    WriteItemResult();
                    UpdateImportProcessUI();
                }
            }
            catch(System.Exception xs)
            {
                // An exception from jp or SLnl6Z is logged here and not rethrown. After a handler
                // failure, ProcessTargetObject still goes on to set updateResult and return true.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    a.y.xz(),
                    "nxZDiZ.j8osm.ApplyUpdateProcess",
                    xs.Message);
            }
        }
        #endregion

    }

    #endregion
}
