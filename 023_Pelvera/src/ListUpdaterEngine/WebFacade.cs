/*
 * Drives the metadata update of remote list items, folders and files, and keeps the per-item state
 * in instance fields of this partial class. SharepointMetadataInitializeUpdateItem clears that
 * state, resolves column names and mappings, and calls UpdateColumnsTable. That call fills
 * version, date, author, content and approval data from the matching source row. The method then
 * gathers conflicting columns and checks the metadata rule to decide whether synchronization goes
 * on. The other methods wrap remote calls (CheckOut, UndoCheckOut, CheckIn, SaveMetadata and the
 * like) so that failures become _resultCode, _resultMessage and _exceptionMessage values instead
 * of escaping. Callers read shared fields such as _UpdateStatus, _metadataRuleResult,
 * _hasConflictingColumns, _status and _UpdatedItemPath after each call, so the order of calls
 * matters.
 */
namespace ListUpdaterEngine
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Text;
    using System.Globalization;

    using Microsoft.SharePoint.Client;
    using Pelvera.DocKIT.Controls;
    using System.Windows.Forms;
    using Pelvera.SharePoint.Remoting;
    using System.Collections.ObjectModel;
    using System.Linq;

    public partial class WebFacade : d, __nd696e69bc17857f94b8e2375.C0mct
    {
        #region CheckinItem_InternalMethods

        #region UpdateColumnsTable

        /// <summary>
        /// Finds the source data row for the item's full URL and records in _isFileItem whether one
        /// exists. It loads the item columns, then updates folder or item columns. Unless the
        /// action is Delete, it also builds version tables, imports created and modified dates and
        /// users, works out the content path and the approval status and comments, and applies
        /// ResetToApprove and ResetToDraft column mappings. Its text results are joined into
        /// _UpdateStatus. It has no outer try, so exceptions from the column, version or date calls
        /// reach the caller.
        /// </summary>
        private void UpdateColumnsTable(RemoteSiteModel.LibraryFolder Item, bool isFolder)
        {
            DataRow[] rowItem = null;
            // GetItemWhere returns the rows that match the URL. A null or empty array means the
            // item has no source row, and every row check below treats both cases the same way.
            rowItem = GetItemWhere(Item.GetFullUrl());
            // The RootWeb branch and the other branch differ only in the ColumnReset call on the
            // matched row. Both end with the same LoadItemColumns call.
            if (_TemplateVersion == __nec19bca42bf7c655acf012e7.RootWeb)
            {
                if (rowItem != null && rowItem.Length != 0)
                {
                    _isFileItem = true;

                    // When rows match, only the first one is used. CurrentItem is what the
                    // approval and reset steps later in this method receive.
                    CurrentItem = rowItem[0];
                    ColumnReset(CurrentItem);
                }
                else
                {
                    // With no matching row and ListItems loaded, the item counts as not being in
                    // the source, and _metadataRuleResult is set to true.
                    // SharepointMetadataInitializeUpdateItem later tests exactly this pair to add
                    // its "Updated - ..." prefix. When ListItems is null, both fields keep their
                    // earlier values.
                    if (ListItems != null)
                    {
                        _isFileItem = false;
                        _metadataRuleResult = true;
                    }
                }

                LoadItemColumns(_itemColumns, _ItemFullData, 0d, _itmStatus, _columnValues, _colMap, string.Empty, StatusFieldName, _statusColumns, _lookupColumns, _userColumns,
                    true);
            }
            else
            {
                if (rowItem != null && rowItem.Length != 0)
                {
                    _isFileItem = true;

                    // Unlike the RootWeb branch, the matched row is not passed to ColumnReset
                    // here.
                    CurrentItem = rowItem[0];
                }
                else
                {
                    if (ListItems != null)
                    {
                        _isFileItem = false;
                        _metadataRuleResult = true;
                    }
                }

                LoadItemColumns(_itemColumns, _ItemFullData, 0d, _itmStatus, _columnValues, _colMap, string.Empty, StatusFieldName, _statusColumns, _lookupColumns, _userColumns,
                    true);
            }

            // Folders pass the result of GetListItems to the column and version calls, while files
            // pass the item itself. Every folder/file split below follows the same pattern.
            if (isFolder)
            {
                UpdateFolderColumns(Item.GetListItems());
            }
            else
            {
                UpdateItemColumns(Item);
            }

            // Update Version Column
            if (_ItemAction != ItemActionOptions.Delete)
            {
                // This branch tests _MdRule.GetTaskType(), while the later branches test
                // _TemplateVersion. In the other case, version tables are built only when a remote
                // event exists. The event's folder content type settings are copied into
                // _MdRule.Metadata before the call.
                if (_MdRule.GetTaskType() == TemplateVersionSettings.SharePoint2013)
                {
                    if (isFolder)
                    {
                        CreateVersionsTable(Item.GetListItems(), true);
                    }
                    else
                    {
                        CreateVersionsTable(Item);
                    }
                }
                else
                {
                    if (_remoteEvent != null)
                    {
                        _MdRule.Metadata.FolderContentTypeOption = _remoteEvent.MetadataSettings.FolderContentTypeOption;
                        _MdRule.Metadata.FolderContentType = _remoteEvent.MetadataSettings.FolderContentType;
                        if (isFolder)
                        {
                            CreateVersionsTable(Item.GetListItems(), true);
                        }
                        else
                        {
                            CreateVersionsTable(Item);
                        }
                    }
                }
                
                // Receives the text returned by UpdateContentApprovalStatus so it can be appended
                // to _UpdateStatus.
                string strParentFullPath = string.Empty;

                // Update Approval Status And Comments
                if (_isFileItem && CurrentItem != null)
                {
                    // Runs only when a source row was found and CurrentItem is set. Each call
                    // overwrites _hasConflictingColumns through its out parameter.
                    if (isFolder)
                    {
                        strParentFullPath = UpdateContentApprovalStatus(Item.GetListItems(), CurrentItem, out _hasConflictingColumns, true);
                        _UpdateStatus = JoinString(_UpdateStatus, strParentFullPath);
                    }
                    else
                    {
                        strParentFullPath = UpdateContentApprovalStatus(Item, CurrentItem, out _hasConflictingColumns);
                        _UpdateStatus = JoinString(_UpdateStatus, strParentFullPath);
                    }

                    // _metadataRuleResult only accumulates. Once true it stays true, and it
                    // becomes true as soon as _UpdateStatus holds any text.
                    _metadataRuleResult = _metadataRuleResult || (_UpdateStatus != string.Empty);
                }

                // Update File CreatedDate Cell
                if (_TemplateVersion == TemplateVersionSettings.SharePoint2013)
                {
                    ImportDateTimeofCreation(Item);
                }
                else
                {
                    if (_remoteEvent != null)
                    {
                        // Without SharePoint2013 templates, dates are imported only when a remote
                        // event exists. The event's created and modified date options are copied
                        // into _MdRule.Metadata before ImportDateTimeofCreation runs.
                        _MdRule.Metadata.ImportFolderCreatedDate = _remoteEvent.MetadataSettings.ImportFolderCreatedDate;
                        _MdRule.Metadata.FolderCreatedDateOptions = _remoteEvent.MetadataSettings.FolderCreatedDateOptions;
                        _MdRule.Metadata.FolderCreatedDate = _remoteEvent.MetadataSettings.FolderCreatedDate;

                        // File Modified Date
                        _MdRule.Metadata.ImportFolderModifiedDate = _remoteEvent.MetadataSettings.ImportFolderModifiedDate;
                        _MdRule.Metadata.FolderModifiedDateOptions = _remoteEvent.MetadataSettings.FolderModifiedDateOptions;
                        _MdRule.Metadata.FolderModifiedDate = _remoteEvent.MetadataSettings.FolderModifiedDate;
                        ImportDateTimeofCreation(Item);
                    }
                }
                
                // Update File CreatedBy Cell
                if (_TemplateVersion == TemplateVersionSettings.SharePoint2013)
                {
                    ImportCreateByofCreation(Item);
                }
                else
                {
                    if (_remoteEvent != null)
                    {
                        // As with dates, the event's created-by and modified-by options are copied
                        // first. Without a remote event, no author import happens.
                        _MdRule.Metadata.ImportFolderCreatedBy = _remoteEvent.MetadataSettings.ImportFolderCreatedBy;
                        _MdRule.Metadata.FolderCreatedByOptions = _remoteEvent.MetadataSettings.FolderCreatedByOptions;
                        _MdRule.Metadata.FolderCreatedBy = _remoteEvent.MetadataSettings.FolderCreatedBy;

                        // File Modified By
                        _MdRule.Metadata.ImportFolderModifiedBy = _remoteEvent.MetadataSettings.ImportFolderModifiedBy;
                        _MdRule.Metadata.FolderModifiedByOptions = _remoteEvent.MetadataSettings.FolderModifiedByOptions;
                        _MdRule.Metadata.FolderModifiedBy = _remoteEvent.MetadataSettings.FolderModifiedBy;

                        ImportCreateByofCreation(Item);
                    }
                }

                // Cleared so the content step below starts from empty. If neither branch assigns a
                // value (a non-2013 template with no remote event), the path stays empty and the
                // approval switch further down runs.
                _UpdatedFilePath = string.Empty;

                // Update File Content Cell
                if (_TemplateVersion == TemplateVersionSettings.SharePoint2013)
                {
                    _UpdatedFilePath = DefaultContentImportPath(true);
                }
                else
                {
                    if (_remoteEvent != null)
                    {
                        _UpdatedFilePath = DefaultContentImportPath(true);

                        // These approval settings are copied after DefaultContentImportPath. The
                        // approval and comment switches below read them.
                        _MdRule.Metadata.FolderContentApprovalStatus = _remoteEvent.MetadataSettings.FolderContentApprovalStatus;
                        _MdRule.Metadata.FolderContentApprovalStatusColumnName = _remoteEvent.MetadataSettings.FolderContentApprovalStatusColumnName;
                        _MdRule.Metadata.FolderApproverCommentsOption = _remoteEvent.MetadataSettings.FolderApproverCommentsOption;
                        _MdRule.Metadata.FolderContentApprovalStatusComment = _remoteEvent.MetadataSettings.FolderContentApprovalStatusComment;
                    }
                }

                // Check for resetting Apporval Status.
                try
                {
                    // Approval status and comments are worked out only when no content import path
                    // was produced. For example, if DefaultContentImportPath returned "", the
                    // switch runs. If it returned a path, this block is skipped and the path is
                    // kept.
                    if (_UpdatedFilePath == string.Empty)
                    {
                        switch (_MdRule.Metadata.FolderContentApprovalStatus)
                        {
                            // ResetStatus sets the status to Pending and clears the comments. The
                            // comment switch and the staging step below are both skipped for this
                            // option.
                            case ContentApprovalStatusOptions.ResetStatus:
                                _UpdatedFilePath = string.Empty;
                                _ApprovalStatus = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPContentApprovalStatusType.Pending;
                                _ApproverComments = string.Empty;
                                break;
                            // Needs a source row. It reads the configured column from the first
                            // row through JoinPath into _UpdatedFilePath, or writes a
                            // "##InvalidColumnName##<name>##" marker when the column is absent.
                            // _ApprovalStatus is not changed here. With no row, nothing in this
                            // case changes.
                            case ContentApprovalStatusOptions.UpdateWithColumnValue:
                                if (rowItem != null && rowItem.Length != 0)
                                {
                                    if (ListItems.Columns.Contains(_MdRule.Metadata.FolderContentApprovalStatusColumnName))
                                    {
                                        _UpdatedFilePath = JoinPath(rowItem[0][_MdRule.Metadata.FolderContentApprovalStatusColumnName].ToString(), true);
                                    }
                                    else
                                    {
                                        _UpdatedFilePath = "##InvalidColumnName##" + _MdRule.Metadata.FolderContentApprovalStatusColumnName + "##";
                                    }
                                    _ApproverComments = string.Empty;
                                }
                                break;
                            // Any other option value is itself taken as the approval status.
                            default:
                                _UpdatedFilePath = string.Empty;
                                _ApprovalStatus = _MdRule.Metadata.FolderContentApprovalStatus;
                                _ApproverComments = string.Empty;
                                break;
                        }

                        if (_MdRule.Metadata.FolderContentApprovalStatus != ContentApprovalStatusOptions.ResetStatus)
                        {
                            switch (_MdRule.Metadata.FolderApproverCommentsOption)
                            {
                                case ApproverCommentOptions.DoNotUpdate:
                                    _ApproverComments = string.Empty;
                                    break;
                                // Takes the comment from the configured column of the first row
                                // only when a row exists and ListItems has that column. Otherwise
                                // _ApproverComments keeps the value left by the approval switch.
                                case ApproverCommentOptions.UpdateWithColumnValue:
                                    if (rowItem != null && rowItem.Length != 0 && ListItems.Columns.Contains(_MdRule.Metadata.FolderContentApprovalStatusComment))
                                    {
                                        _ApproverComments = rowItem[0][_MdRule.Metadata.FolderContentApprovalStatusComment].ToString();
                                    }
                                    break;
                                default:
                                    // For any other option, ResolveCommentValue turns the
                                    // configured comment setting into the comment text.
                                    _ApproverComments = ResolveCommentValue(_MdRule.Metadata.FolderContentApprovalStatusComment, true);
                                    break;
                            }
                        }

                        // Overrides are staged only for folders, only when
                        // __n3bb7b983834f2523ff7a01f9 on the item's web returns true, and not
                        // under ResetStatus. The status is staged as its ToString text under the
                        // key "OverrideApprovalStatus", and the comments under
                        // "OverrideApprovalComments".
                        if (Item.GetWeb().__n3bb7b983834f2523ff7a01f9() && _MdRule.Metadata.FolderContentApprovalStatus != ContentApprovalStatusOptions.ResetStatus)
                        {
                            if (isFolder)
                            {
                                Item.GetListItems().StageMetadataValue("OverrideApprovalStatus", _ApprovalStatus.ToString());
                                Item.GetListItems().StageMetadataValue("OverrideApprovalComments", _ApproverComments);
                            }
                        }
                    }
                }
                catch (Exception einsp)
                {
                    // A failure anywhere in the approval block is logged and swallowed, and the
                    // reset-mapping steps below still run.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - UpdateColumnsTable(OverrideApprovalStatusComments).", "Metadata Update", "Override approval status and comments failed.", einsp.Message);
                }

                // Check for Metadata - Column Mapping - (Content Approval Status From) having ResetToApprove
                bool _MappingColumnsHaveResetVal = false;
                // Scans the remote event's column mapping for a column whose type is
                // "ResetToApprove", compared case-insensitively. The scan stops at the first hit,
                // so several such columns still lead to one reset.
                if (_remoteEvent != null)
                {
                    foreach (MappingColumns clmn in _remoteEvent.ColumnMapping.Columns)
                    {
                        if (string.Equals(clmn.type, "ResetToApprove", StringComparison.InvariantCultureIgnoreCase))
                        {
                            _MappingColumnsHaveResetVal = true;
                            break;
                        }
                    }
                }
                // Runs whether or not a source row was found, passing CurrentItem as it stands.
                // The returned text joins _UpdateStatus, and _hasConflictingColumns is overwritten
                // again.
                if (_MappingColumnsHaveResetVal)
                {
                    string strUpdated = string.Empty;
                    if (isFolder)
                    {
                        strUpdated = ResetFolderToApproved(Item.GetListItems(), CurrentItem, out _hasConflictingColumns, true);
                        _UpdateStatus = JoinString(_UpdateStatus, strUpdated);
                    }
                    else
                    {
                        strUpdated = ResetItemToApproved(Item, CurrentItem, out _hasConflictingColumns);
                        _UpdateStatus = JoinString(_UpdateStatus, strUpdated);
                    }

                    _metadataRuleResult = _metadataRuleResult || (_UpdateStatus != string.Empty);
                }

                // Check for Metadata - Column Mapping - (Content Approval Status From) having Reset To Draft
                bool _MappingColumnsHaveResetDraftVal = false;
                // Same scan for "ResetToDraft". Both resets can run for one item, and the draft
                // reset runs after the approve reset.
                if (_remoteEvent != null)
                {
                    foreach (MappingColumns clmn in _remoteEvent.ColumnMapping.Columns)
                    {
                        if (string.Equals(clmn.type, "ResetToDraft", StringComparison.InvariantCultureIgnoreCase))
                        {
                            _MappingColumnsHaveResetDraftVal = true;
                            break;
                        }
                    }
                }
                if (_MappingColumnsHaveResetDraftVal)
                {
                    string strUpdated = string.Empty;
                    if (isFolder)
                    {
                        strUpdated = ResetFolderToDraft(Item.GetListItems(), CurrentItem, out _hasConflictingColumns, true);
                        _UpdateStatus = JoinString(_UpdateStatus, strUpdated);
                    }
                    else
                    {
                        strUpdated = ResetItemToDraft(Item, CurrentItem, out _hasConflictingColumns);
                        _UpdateStatus = JoinString(_UpdateStatus, strUpdated);
                    }

                    _metadataRuleResult = _metadataRuleResult || (_UpdateStatus != string.Empty);
                }

            }

            // Clears the local row array once processing ends.
            rowItem = null;
        }
        #endregion

        #region ConflictingColumnsList

        /// <summary>
        /// Adds a "+ name" line to _UpdateStatus for each rule column that is in the metadata list,
        /// has an empty GetDefaultValue value, is not a mapped value, and is empty on the item.
        /// </summary>
        private void ConflictingColumnsList(RemoteSiteModel.LibraryFolder Item)
        {
            // Makes sure existing status text ends with a newline, so each "+ name" entry added
            // below starts on its own line.
            if (_UpdateStatus != string.Empty && !_UpdateStatus.EndsWith(Environment.NewLine))
                _UpdateStatus += Environment.NewLine;

            try
            {
                if (_metadataColumnsList != null)
                {
                    // Walks the list fields returned by GetListFields, cast to CollectionBase.
                    // Null entries are skipped, and a field is considered only when q4CKF returns
                    // true.
                    foreach (RemoteSiteModel.RemoteListField metaData in (System.Collections.CollectionBase)_dockitListManagement.GetListFields())
                    {
                        if (metaData != null)
                        {
                            if (metaData.q4CKF())
                            {
                                if (_metadataColumnsList.FieldNames.Contains(metaData.GetInternalName()))
                                {
                                    if (metaData.GetDefaultValue() == string.Empty)
                                    {
                                        // Fields already present as values in
                                        // _columnMappingList.awf are skipped.
                                        if (_columnMappingList.awf.ContainsValue(metaData) == false)
                                        {
                                            if (Item != null)
                                            {
                                                // UsedByOtherConColumn returns true when the item's
                                                // value for that column is null or empty. For
                                                // example, an item whose column holds "" gets a "+
                                                // DisplayName" line, and _hasConflictingColumns is
                                                // set to true.
                                                if (UsedByOtherConColumn(Item, metaData.GetInternalName()))
                                                {
                                                    _hasConflictingColumns = true;

                                                    if (_UpdateStatus != string.Empty && !_UpdateStatus.EndsWith(Environment.NewLine))
                                                        _UpdateStatus += Environment.NewLine;

                                                    _UpdateStatus += "+ " + metaData.GetDisplayName() + Environment.NewLine;
                                                    _metadataRuleResult = _metadataRuleResult || (_UpdateStatus != string.Empty);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }

                }
            }
            catch (Exception _ex)
            {
                // Errors are logged and swallowed. Lines already added to _UpdateStatus stay in
                // place.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - ConflictingColumnsList.", "Metadata Update", "Conflicting columns check failed.", _ex.Message);
            }
        }

        /// <summary>
        /// Returns true when the item's property for the named column is null or has empty text,
        /// and false when it has a value. Any exception while reading the property also yields
        /// true, after the error is logged.
        /// </summary>
        private bool UsedByOtherConColumn(RemoteSiteModel.LibraryFolder Item, string strOtherColName)
        {
            bool boolVal = true;
            try
            {
                boolVal = Item.GetListItemProperties()[strOtherColName] == null || string.IsNullOrEmpty(Item.GetListItemProperties()[strOtherColName].ToString());
            }
            catch (Exception ex1)
            {
                boolVal = true;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKit - UsedByOtherConColumn().", "DocKit Analysis", ex1.Message);
            }

            return boolVal;
        }
        #endregion

        #region GetRowsWithWhereCondition
        /// <summary>
        /// Sets _OriginalName from the "OriginalItemName" column of the first row matching
        /// filePath. A DBNull value gives "", and no matching row or no such column gives an empty
        /// string. On an exception, _OriginalName keeps its previous value and the error is logged
        /// with filePath.
        /// </summary>
        private void GetRowListWhere(string filePath)
        {
            DataRow[] rowFileItem = null;
            DataRow tmpRow = null;
            try
            {
                rowFileItem = GetItemWhere(filePath);

                if (rowFileItem != null && rowFileItem.Length != 0)
                {
                    tmpRow = rowFileItem[0];
                }

                if (tmpRow != null && tmpRow.Table.Columns.IndexOf("OriginalItemName") != -1)
                {
                    _OriginalName = (System.DBNull.Value.Equals(tmpRow["OriginalItemName"]) ? "" : tmpRow["OriginalItemName"].ToString());
                }
                else
                {
                    _OriginalName = string.Empty;
                }
            }
            catch (Exception einsp)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - GetRowListWhere()", "OriginalItemName Column", einsp.Message, filePath);
            }
            finally
            {
                rowFileItem = null;
                tmpRow = null;
            }
        }

        /// <summary>
        /// Same as GetRowListWhere, except that the rows come from GetItemWhere1.
        /// </summary>
        private void GetRowListWhere1(string filePath)
        {
            DataRow[] rowFileItem = null;
            DataRow tmpRow = null;
            try
            {
                rowFileItem = GetItemWhere1(filePath);

                if (rowFileItem != null && rowFileItem.Length != 0)
                {
                    tmpRow = rowFileItem[0];
                }

                if (tmpRow != null && tmpRow.Table.Columns.IndexOf("OriginalItemName") != -1)
                {
                    _OriginalName = (System.DBNull.Value.Equals(tmpRow["OriginalItemName"]) ? "" : tmpRow["OriginalItemName"].ToString());
                }
                else
                {
                    _OriginalName = string.Empty;
                }
            }
            catch (Exception einsp)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - GetRowListWhere1()", "OriginalItemName Column", einsp.Message, filePath);
            }
            finally
            {
                rowFileItem = null;
                tmpRow = null;
            }
        }
        #endregion

        #region Update(Item/File)Sharepoint2010
        /// <summary>
        /// Prepares the metadata update of one item and returns true when synchronization should go
        /// on. On false, the result has already been written through WriteItemResult. The steps run
        /// in a fixed order. Parameters are reset, then names and mappings are resolved, then the
        /// row-based column update runs, then conflicting columns are collected, and last the
        /// metadata rule is validated.
        /// </summary>
        private bool SharepointMetadataInitializeUpdateItem(RemoteSiteModel.LibraryFolder Item, string strFilePath, bool isFolder)
        {
            Item.GetFullUrl();
            // ResetParameters comes first so that state left by the previous item does not leak
            // into this one.
            ResetParameters();
            UpdateColumnNames(Item);
            AssignColMapTypeToLocal(Item, isFolder);

            _status = "Initializing list item metadata update";
            _UpdatedItemPath = Item.GetFullUrl();
            _resultCode = 0;
            _exceptionMessage = "";
            _resultMessage = "";

            // The parameterless UpdateColumnsTable and PrepareColumnMappings run before the item
            // overload, which consumes the column and mapping data they prepare.
            _transactionTime = DateTime.Now;

            UpdateColumnsTable();
            PrepareColumnMappings();

            UpdateColumnsTable(Item, isFolder);

            // ProcessConflictingColumn runs before ConflictingColumnsList. ConflictingColumnsList
            // then appends "+ name" lines to _UpdateStatus and may set _hasConflictingColumns.
            ProcessConflictingColumn();

            ConflictingColumnsList(Item);

            // Starts as ErrorOccurred, and stays so whenever validation is not run. For example,
            // if metadata changed but _isMetadataRuleViolated is false and _metadataColumnsUpdated
            // is false, the item is reported as -704 with _MetadataRuleResultMessage.
            MetadataRuleValidationResult _result = MetadataRuleValidationResult.ErrorOccurred;

            String _UpdateNewStatus = "";
            // When nothing changed and nothing is pending, the item is treated as updated and no
            // rule is checked.
            if (_metadataChanged || _hasPendingChanges)
            {
                if (_isMetadataRuleViolated)
                {
                    // Uses the out-parameter overload of ValidateMetadataRule, not the
                    // column-based overload in this file. _UpdateNewStatus receives its message.
                    _result = ValidateMetadataRule(out _UpdateNewStatus);

                    if (_result == MetadataRuleValidationResult.Satisfied)
                    {
                        // Under a satisfied rule, the item is imported only when the
                        // ImportIfRuleSatisfied flag matching the action is set; otherwise
                        // _metadataColumnsUpdated keeps its earlier value.
                        if ((_TemplateVersion == TemplateVersionSettings.SharePoint2013 && _ItemAction == ItemActionOptions.Delete) ? _MdRule.DeleteRuleSettings.ImportIfRuleSatisfied : _MdRule.UpdateRuleSettings.ImportIfRuleSatisfied)
                        {
                            _metadataColumnsUpdated = true;
                        }
                    }
                    else if (_result == MetadataRuleValidationResult.NotSatisfied)
                    {
                        // A rule that is not satisfied imports the item when the matching
                        // ImportIfRuleSatisfied flag is false. With SharePoint2013 templates and a
                        // Delete action, the delete settings are consulted, and the update
                        // settings in every other case. For example, an update action with the
                        // flag false sets _metadataColumnsUpdated to true.
                        if (_TemplateVersion == TemplateVersionSettings.SharePoint2013)
                        {
                            if (_ItemAction == ItemActionOptions.Delete)
                            {
                                if (!_MdRule.DeleteRuleSettings.ImportIfRuleSatisfied)
                                {
                                    _metadataColumnsUpdated = true;
                                }
                            }
                            else
                            {
                                if (!_MdRule.UpdateRuleSettings.ImportIfRuleSatisfied)
                                {
                                    _metadataColumnsUpdated = true;
                                }
                            }
                        }
                        else
                        {
                            if (!_MdRule.UpdateRuleSettings.ImportIfRuleSatisfied)
                            {
                                _metadataColumnsUpdated = true;
                            }
                        }
                    }
                    else if (_result == MetadataRuleValidationResult.ErrorOccurred)
                    {
                        // A validation error always blocks the update.
                        _metadataColumnsUpdated = false;
                    }
                }
                else
                {
                    // Clearing the flag does not change _metadataColumnsUpdated, which keeps
                    // whatever value it had before this method.
                    _isMetadataRuleViolated = false;
                }
            }
            else
            {
                _metadataColumnsUpdated = true;
            }

            if (!_metadataColumnsUpdated)
            {
                // A blocked item gets code -704 on a validation error. The message is taken from
                // the validator when the rule was flagged as violated, and from
                // _MetadataRuleResultMessage otherwise. Any other block gets code 20 and counts as
                // a skipped record.
                if (_result == MetadataRuleValidationResult.ErrorOccurred)
                {
                    _resultCode = -704;
                    _resultMessage = "";

                    if (_isMetadataRuleViolated)
                    {
                        _exceptionMessage = _UpdateNewStatus;
                    }
                    else
                    {
                        _exceptionMessage = _MetadataRuleResultMessage;
                    }
                }
                else
                {
                    _resultCode = 20;
                    _resultMessage = "";
                    _skippedRecords = _skippedRecords + 1;
                }
            }

            // An invalid remote event overrides the result with -10 and a configuration message,
            // but only while _resultMessage is still empty.
            if (_EventInvalidateException && _resultMessage == "")
            {
                _resultCode = -10;
                _resultMessage = "Invalid remote events are invoked. Configure the remote events correctly.";
                _resultMessage += " Please verify the license as well.";
            }

            // On Errors, Skip updating metadata and return the value.
            if (!_metadataColumnsUpdated || _EventInvalidateException)
            {
                // When the item had no source row but list items were loaded and rule results
                // exist, a fixed "Updated - ..." line is put before _UpdateStatus. The same text
                // is joined whatever _hasConflictingColumns holds.
                if (_metadataRuleResult && !_isFileItem && ListItems != null)
                {
                    if (_hasConflictingColumns)
                    {
                        _UpdateStatus = JoinString("Updated - List Item's metadata values updated with updated metadata resolution rule.", _UpdateStatus);
                    }
                    else
                    {
                        _UpdateStatus = JoinString("Updated - List Item's metadata values updated with updated metadata resolution rule.", _UpdateStatus);
                    }
                }

                // The result is written before returning false, so callers that stop here do not
                // write it again.
                WriteItemResult(); 

                return false; // exit from the synchronization - returns - Unfinished.
            }

            return true; // continue to the synchronization - returns - finished.
        }

        /// <summary>
        /// Checks out the file and returns whether that worked. A false return and a thrown
        /// exception both set _exceptionMessage, with the exception text appended when there is
        /// one. PrepareUpdateWorkingCopy keeps the return value to decide between undo check-out
        /// and check-in later.
        /// </summary>
        private bool SharepointMetadataInitializeUpdateFile(RemoteSiteModel.DocumentRecord colItem)
        {
            bool boolVal = true;
            string _strErrMsg = string.Empty;

            try
            {
                boolVal = colItem.CheckOut();
            }
            catch (Exception ex)
            {
                _strErrMsg = ex.Message;
                boolVal = false;
            }
            finally
            {
                if (boolVal == false)
                {
                    _exceptionMessage = "Exception occurred during the loading of List Item Form.";
                    if (_strErrMsg != string.Empty)
                    {
                        _exceptionMessage = _exceptionMessage + " Error: " + _strErrMsg;
                    }
                }
            }

            return boolVal;
        }

        /// <summary>
        /// Undoes a check-out and returns whether that worked. For a SoapException, the detail
        /// node's inner text is preferred over the exception message. Any failure sets
        /// _exceptionMessage.
        /// </summary>
        private bool SharepointMetadataRevertUpdateFile(RemoteSiteModel.DocumentRecord colItem)
        {
            bool boolVal = true;
            string _strErrMsg = string.Empty;

            try
            {
                boolVal = colItem.UndoCheckOut();
            }
            catch (System.Web.Services.Protocols.SoapException soapEx)
            {
                _strErrMsg = soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message;
                boolVal = false;
            }
            catch (Exception ex)
            {
                _strErrMsg = ex.Message;
                boolVal = false;
            }
            finally
            {
                if (boolVal == false)
                {
                    _exceptionMessage = "Either permission is insufficient or checking out file failed or library is against the file version policy.";
                    if (_strErrMsg != string.Empty)
                    {
                        _exceptionMessage = _exceptionMessage + " Error: " + _strErrMsg;
                    }
                }
            }

            return boolVal;
        }

        /// <summary>
        /// Checks the file in with properties XML for the modified-by user. The XML is generated
        /// with flag true only when _UpdatedModifiedByUserID has a value; otherwise an empty string
        /// is passed. If the first CheckIn throws, XML is generated again with flag false and
        /// CheckIn is retried with false. Success on the retry makes the method return true without
        /// setting _exceptionMessage.
        /// </summary>
        private bool SetUpdatedMetadata(RemoteSiteModel.DocumentRecord colItem)
        {
            bool boolVal = true;
            string _strErrMsg = string.Empty;
            string _xmlMetadata = "";
            try
            {
                if (!string.IsNullOrEmpty(_UpdatedModifiedByUserID))
                {
                    _xmlMetadata = GeneratePropertiesXml(_UpdatedModifiedByUserID, true);
                }

                colItem.CheckIn(_xmlMetadata, true);
            }
            catch (Exception ex)
            {
                _strErrMsg = ex.Message;
                boolVal = false;

                _xmlMetadata = GeneratePropertiesXml(_UpdatedModifiedByUserID, false);
                try
                {
                    colItem.CheckIn(_xmlMetadata, false);
                    boolVal = true;
                }
                catch (Exception)
                {
                    boolVal = false;
                }
            }
            finally
            {
                if (boolVal == false)
                {
                    _exceptionMessage = "Failed to update Created By and Modified By user info.";
                    if (_strErrMsg != string.Empty)
                    {
                        _exceptionMessage = _exceptionMessage + " Error: " + _strErrMsg;
                    }
                }
            }

            return boolVal;
        }

        /// <summary>
        /// Same idea as SetUpdatedMetadata, but it builds the XML with flag false and uses
        /// OverwriteCheckIn with no retry. A failure is logged and sets _exceptionMessage.
        /// </summary>
        private bool SetUpdatedMetadataProperties(RemoteSiteModel.DocumentRecord colItem)
        {
            bool boolVal = true;
            string _strErrMsg = string.Empty;
            string _xmlMetadata = "";
            try
            {
                if (!string.IsNullOrEmpty(_UpdatedModifiedByUserID))
                {
                    _xmlMetadata = GeneratePropertiesXml(_UpdatedModifiedByUserID, false);
                }

                colItem.OverwriteCheckIn(_xmlMetadata);
            }
            catch (Exception ex)
            {
                _strErrMsg = ex.Message;
                boolVal = false;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - SetUpdatedMetadata.", "Metadata Update", ex.Message);
            }
            finally
            {
                if (boolVal == false)
                {
                    _exceptionMessage = "Failed to update Created By and Modified By user info.";
                    if (_strErrMsg != string.Empty)
                    {
                        _exceptionMessage = _exceptionMessage + " Error: " + _strErrMsg;
                    }
                }
            }

            return boolVal;
        }

        #endregion

        #region PrepareUpdateItem

        /// <summary>
        /// Resets the document's status and then calls JDuol, whose result becomes the return
        /// value. On success it counts a success record, clears both messages and calls
        /// __n7de03e01a18803236d03966f. A false result or an exception gives the permission
        /// message, with any exception text appended.
        /// </summary>
        private bool PrepareUpdateItem(RemoteSiteModel.DocumentRecord colItem)
        {
            bool _retValue = true;
            string _strErrMsg = string.Empty;

            try
            {
                _transactionTime = DateTime.Now;
                _status = "Excluding metadata updating and checked-out list item";
                _UpdatedItemPath = colItem.GetFullUrl();

                colItem.ResetStatus();
                _retValue = colItem.JDuol();
            }
            catch (Exception _ex)
            {
                _strErrMsg = _ex.Message;
                _retValue = false;
            }
            finally
            {
                if (_retValue == false)
                {
                    _exceptionMessage = "There is no permission to update existing item.";
                    if (_strErrMsg != string.Empty)
                    {
                        _exceptionMessage = _exceptionMessage + " Error: " + _strErrMsg;
                    }
                }
                else
                {
                    _successRecords++;
                    _exceptionMessage = "";
                    _resultMessage = "";
                    __nd696e69bc17857f94b8e2375.__nb572e6d50f507556cf64d7e2.__n7de03e01a18803236d03966f();
                }
            }
            return _retValue;
        }

        #endregion

        #region PrepareUpdateWorkingCopy12

        /// <summary>
        /// Saves a document's metadata and returns whether SaveMetadata succeeded. The out values
        /// receive the object version and the object size as text. A check-out is attempted only
        /// when __n9adad7cd7c18e76640cc5020 returns true and __n3a58cf484cbab43c1b6169c8 returns
        /// false. Errors in that step are logged and the save still runs.
        /// </summary>
        private bool PrepareUpdateWorkingCopy(RemoteSiteModel.DocumentRecord colItem, out string _UpdateSuccessMsg, out string _exceptionMsg)
        {
            bool _retValue = true;
            string _strErrMsg = string.Empty;
            bool _formLoaded = false;

            _UpdateSuccessMsg = string.Empty;
            _exceptionMsg = string.Empty;

            try
            {
                _transactionTime = DateTime.Now;
                _status = "Updating System properties";
                _UpdatedItemPath = colItem.GetFullUrl();
                UpdateColumnNames(colItem);

                try
                {
                    if (_dockitListManagement.__n9adad7cd7c18e76640cc5020())
                    {
                        colItem.ResetStatus();
                        if (!colItem.__n3a58cf484cbab43c1b6169c8())
                        {
                            _formLoaded = SharepointMetadataInitializeUpdateFile(colItem);
                        }
                    }
                }
                catch (Exception einsp)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - PrepareUpdateWorkingCopy.", "Metadata Update", "Loading list item form failed.", einsp.Message);
                }

                // If SaveMetadata throws, the out values keep the empty strings set at the top.
                _retValue = colItem.SaveMetadata();
                _UpdateSuccessMsg = colItem.GetObjectVersion().ToString();
                _exceptionMsg = colItem.GetObjectSize().ToString();
            }
            catch (Exception _ex)
            {
                _strErrMsg = _ex.Message;
                _retValue = false;

            }
            finally
            {
                // On failure, a successful check-out is undone. Code -800 is then set and
                // _exceptionMessage is replaced with the save error, which is empty when
                // SaveMetadata simply returned false. That replacement also drops any message
                // written by the undo.
                if (_retValue == false)
                {
                    try
                    {
                        if (_formLoaded)
                        {
                            SharepointMetadataRevertUpdateFile(colItem);
                        }
                    }
                    catch (Exception einsp)
                    {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - PrepareUpdateWorkingCopy - rollback failed. ", "Metadata Update", "Rollback failed.", einsp.Message);
                    }

                    _resultCode = -800;
                    _resultMessage = "Failed to update the list item.";

                    _exceptionMessage = _strErrMsg;
                }
                else
                {
                    // On success, a successful check-out is followed by a check-in through
                    // SetUpdatedMetadata. _exceptionMessage is then cleared, which drops any
                    // message that step set.
                    try
                    {
                        if (_formLoaded)
                        {
                            SetUpdatedMetadata(colItem);
                        }
                    }
                    catch (Exception einsp)
                    {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - PrepareUpdateWorkingCopy - rollback failed. ", "Metadata Update", "Updating user info failed.", einsp.Message);
                    }

                    _exceptionMessage = "";
                    _resultMessage = "List item updated.";
                }
            }

            return _retValue;
        }

        /// <summary>
        /// Saves an export item's metadata, choosing the route by the server family of the list's
        /// web and by _UpdatedRecently. Whatever the route, it resets the status and reads the
        /// object version into the first out value. The second out value is always left empty.
        /// Unlike the document overload, errors are joined onto the existing _exceptionMessage, and
        /// success does not clear it.
        /// </summary>
        private bool PrepareUpdateWorkingCopy(RemoteSiteModel.ExportItem File, out string _UpdateSuccessMsg, out string _exceptionMsg)
        {
            bool _retValue = true;
            string _strErrMsg = string.Empty;
            Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPMetadataUpdateDetails libraryItem = null;

            _UpdateSuccessMsg = string.Empty;
            _exceptionMsg = string.Empty;

            try
            {
                _transactionTime = DateTime.Now;
                _status = "Updating file properties";
                _UpdatedItemPath = File.GetFullUrl();
                UpdateColumnNames(File);

                if (_dockitListManagement.GetWeb().GetObjectVersion().GetServerFamily() == SPVersionFamily.SharePoint2013)
                {
                    // GetMetadataUpdateDetails supplies the update type that, together with the
                    // suppression and forced-version flags, picks the branch below.
                    libraryItem = GetMetadataUpdateDetails(File);

                    // Nothing is routed when no suppression, no forced version and no update type
                    // are needed; the plain SaveMetadata save runs instead.
                    if (_MdRule.FileOptions.VersionSuppressRequired || _forceVersionUpdate || libraryItem.UpdateType != Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPMetadataUpdateType.UpdateNone)
                    {
                        // When the item was updated recently and _supportSPO is set, the save goes
                        // through _listManager: qu when the object exists, qt otherwise. _retValue
                        // stays true on this path, and _auditMessage takes the text from BYp5WZ.
                        if (_UpdatedRecently && _supportSPO)
                        {
                            if (File.ObjectExists())
                            {
                                _listManager.qu(File, _MdRule.FileOptions.VersionSuppressRequired, libraryItem);
                                _auditMessage = File.BYp5WZ();
                            }
                            else
                            {
                                _listManager.qt(File, true, libraryItem);
                                _auditMessage = File.BYp5WZ();
                            }
                        }
                        else
                        {
                            // Otherwise the suppression flag is passed to
                            // __na2bc2485fffbcc9eb8b7db2d before SaveMetadata, and JKN0x runs
                            // after it.
                            File.__na2bc2485fffbcc9eb8b7db2d(_MdRule.FileOptions.VersionSuppressRequired);
                            _retValue = File.SaveMetadata();
                            File.JKN0x();
                        }
                    }
                    else
                    {
                        _retValue = File.SaveMetadata();
                    }
                }
                else if (_UpdatedRecently)
                {
                    if (File.ObjectExists() && _MdRule.FileOptions.VersionSuppressRequired)
                    {
                        // An existing object with version suppression required goes only through
                        // qu with true, with no SaveMetadata call on this path.
                        _listManager.qu(File, true);
                    }
                    else if (_forceVersionUpdate)
                    {
                        // Records the check result before SaveMetadata so that the status is reset only
                        // when the check was false before the save.
                        bool errorMessages = !File.ObjectExists();

                        _retValue = File.SaveMetadata();

                        if (errorMessages)
                        {
                            File.ResetStatus();
                        }

                        _listManager.qu(File, true);
                    }
                    else
                    {
                        _retValue = File.SaveMetadata();
                    }

                    // These status and version steps are repeated after the if/else, so recently
                    // updated items run them twice.
                    File.ResetStatus();
                    _UpdateSuccessMsg = File.GetObjectVersion().ToString();

                    // The version log is created only after a successful save. A failure adds a
                    // message but does not change the return value.
                    if (_retValue && !CreatedVersionLog(File))
                    {
                        _exceptionMessage = JoinString(_exceptionMessage, "Failed to update version log.");
                    }
                }
                else
                {
                    _retValue = File.SaveMetadata();
                }

                // Runs for every route, so the version reported in the out value is read after the
                // final status reset.
                File.ResetStatus();
                _UpdateSuccessMsg = File.GetObjectVersion().ToString();
            }
            catch (Exception _ex)
            {
                _strErrMsg = _ex.Message;
                _retValue = false;
            }
            finally
            {
                if (_retValue == false)
                {
                    _resultCode = -800;
                    _resultMessage = "Failed to update the list item.";

                    // Appended rather than assigned, so messages such as the version-log failure
                    // stay in place.
                    _exceptionMessage = JoinString(_exceptionMessage, _strErrMsg);
                }
                else
                {
                    _resultMessage = "List item updated.";
                }
            }

            return _retValue;
        }

        #endregion

        #region WriteLog

        /// <summary>
        /// Builds an HTML list of version-history values for the export item and joins it onto
        /// _exceptionMessage, setting _resultMessage to say whether anything was added. Each line
        /// has the form "&lt;li&gt;name : value&lt;/li&gt;", and fields whose value is empty are
        /// left out.
        /// </summary>
        private void WriteLogMessage(RemoteSiteModel.ExportItem File)
        {
            string _retLogMsg = string.Empty;
            StringBuilder _sbLog = new StringBuilder();
            ReadOnlyCollection<string> _colItem = null;

            try
            {
                _transactionTime = DateTime.Now;
                _status = "Accessing log file";
                _UpdatedItemPath = File.GetFullUrl();

                if (!string.IsNullOrEmpty(_versionHistoryMessageTitle))
                {
                    // The configured titles are split on ';' and empty entries are skipped. Each
                    // value is trimmed for the lookup, but the label keeps the untrimmed text. For
                    // example, "Title; Status" looks up "Title" and "Status" but labels the second
                    // line " Status".
                    string[] arrVersionFields = _versionHistoryMessageTitle.Split(new char[] { ';' });
                    foreach (string _value in arrVersionFields)
                    {
                        try
                        {
                            if (!string.IsNullOrEmpty(_value))
                            {
                                // Recently updated items read the value through _listManager.qv.
                                // Others read it from the attachment list's JDuol.
                                if (_UpdatedRecently)
                                {
                                    _retLogMsg = _listManager.qv(File, _value.Trim());
                                    if (!string.IsNullOrEmpty(_retLogMsg))
                                    {
                                        _sbLog.AppendLine(@"<li>" + _value + @" : " + _retLogMsg + @"</li>");
                                    }
                                }
                                else
                                {
                                    _retLogMsg = File.GetAttachmentList().JDuol(_value.Trim());
                                    if (!string.IsNullOrEmpty(_retLogMsg))
                                    {
                                        _sbLog.AppendLine(@"<li>" + _value + @" : " + _retLogMsg + @"</li>");
                                    }
                                }
                            }
                        }
                        catch (Exception _ex)
                        {
                            // A failing field is logged and the loop goes on to the next field.
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - WriteLogMessage.", "Version History Message", "Exception - Invalid version enabled column title - ", _ex.Message
                            , _versionHistoryMessageTitle);
                        }
                    }
                }
                else
                {
                    // No explicit version settings given, so add all version fields to User defined log message
                    _colItem = File.GetAttachmentList().GetNames();
                    foreach (string _val in _colItem)
                    {
                        try
                        {
                            if (!string.IsNullOrEmpty(_val))
                            {
                                _retLogMsg = File.GetAttachmentList().JDuol(_val.Trim());
                                if (!string.IsNullOrEmpty(_retLogMsg))
                                {
                                    _sbLog.AppendLine(@"<li>" + _val + @" : " + _retLogMsg + @"</li>");
                                }
                            }
                        }
                        catch (Exception _ex)
                        {
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - WriteLogMessage.", "Version History Message", "Exception - Invalid version enabled column title - All visible version enabled fields included", _ex.Message);
                        }
                    }
                }
            }
            catch (Exception _ex)
            {
                // An outer failure puts the exception text into the builder. The finally block
                // then reports "Version history message added." with that text.
                _sbLog.AppendLine(_ex.Message + Environment.NewLine);

                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - WriteLogMessage.", "Version History Message", _ex.Message);
            }
            finally
            {
                // A non-empty builder is joined onto the existing _exceptionMessage rather than
                // replacing it.
                if (_sbLog.Length > 0)
                {
                    _resultMessage = "Version history message added.";
                    _exceptionMessage = JoinString(_exceptionMessage, "The content item has been updated with the following metadata information - " + _sbLog.ToString());
                }
                else
                {
                    _resultMessage = "No version history message added.";
                }
            }
        }

        #endregion

        #region PrepareUpdateWorkingCopy

        /// <summary>
        /// Resets the export item's status, resolves column names and returns the result of JDuol.
        /// On success it counts a success record, clears both messages and calls
        /// __n7de03e01a18803236d03966f. On failure it logs, sets code -800 and puts the error text
        /// in _exceptionMessage.
        /// </summary>
        private bool PrepareUpdateWorkingCopy(RemoteSiteModel.ExportItem File)
        {
            bool _retValue = true;
            string _strErrMsg = string.Empty;

            try
            {
                _transactionTime = DateTime.Now;
                _status = "Updating System properties";
                _UpdatedItemPath = File.GetFullUrl();

                File.ResetStatus();
                _UpdatedItemPath = File.GetFullUrl();
                UpdateColumnNames(File);
                _retValue = File.JDuol();
            }
            catch (Exception _ex)
            {
                _strErrMsg = _ex.Message;
                _retValue = false;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - PrepareUpdateWorkingCopy.", "Metadata Update", _ex.Message);
            }
            finally
            {
                if (_retValue == false)
                {
                    _resultCode = -800;
                    _resultMessage = "Failed to update system properties.";

                    _exceptionMessage = _strErrMsg;
                }
                else
                {
                    _successRecords++;
                    _exceptionMessage = "";
                    _resultMessage = "";
                    __nd696e69bc17857f94b8e2375.__nb572e6d50f507556cf64d7e2.__n7de03e01a18803236d03966f();
                }
            }

            return _retValue;
        }

        /// <summary>
        /// Resets a folder or list item and returns the result of JDuol. Successes increment
        /// _updatedListItems and name the root folder separately, found through Equals with
        /// GetRootFolder. Failures get code -800. WriteItemResult runs after the finally block in
        /// both outcomes, so callers must not write the result again.
        /// </summary>
        private bool PrepareUpdateListItem(RemoteSiteModel.LibraryFolder Item)
        {
            bool _retValue = true;
            string _strErrMsg = string.Empty;

            try
            {
                _transactionTime = DateTime.Now;
                _status = "Updating list item properties";
                _UpdatedItemPath = Item.GetFullUrl();
                UpdateColumnNames(Item);

                Item.ResetStatus();
                _retValue = Item.JDuol();
            }
            catch (Exception _ex)
            {
                _strErrMsg = _ex.Message;
                _retValue = false;
            }
            finally
            {
                if (_retValue == false)
                {
                    _resultCode = -800;
                    _resultMessage = "Failed to update list item properties.";

                    _exceptionMessage = _strErrMsg;
                }
                else
                {
                    _updatedListItems++;
                    _exceptionMessage = "";
                    if (Item.Equals(_dockitListManagement.GetRootFolder()))
                    {
                        _resultMessage = "Root folder updated.";
                    }
                    else
                    {
                        _resultMessage = "List item properties updated.";
                    }
                }
            }

            WriteItemResult();
            return _retValue;
        }

        #endregion

        #endregion

        #region ValidateMetadataRule
        /// <summary>
        /// Returns true only when the column's display name matches
        /// _MdRule.Metadata.ReferenceColumn, compared case-insensitively with invariant culture,
        /// and the action allows it. CreateNew gives false, UpdateOrCreate gives whether the object
        /// exists, and UpdateAll or any other action gives true. A null column, a name mismatch or
        /// an exception gives false. For example, ReferenceColumn "Title", column "TITLE",
        /// UpdateOrCreate and an existing object give true.
        /// </summary>
        private bool ValidateMetadataRule(RemoteSiteModel.DocumentRecord colItem, RemoteSiteModel.RemoteListField _MappingColumn)
        {
            try
            {
                if (_MappingColumn != null)
                {
                    if (String.Compare(_MdRule.Metadata.ReferenceColumn, _MappingColumn.GetDisplayName(), true, CultureInfo.InvariantCulture) == 0)
                    {
                        switch (_ItemAction)
                        {
                            case ItemActionOptions.CreateNew:
                                return false;
                            case ItemActionOptions.UpdateOrCreate:
                                return colItem.ObjectExists();
                            case ItemActionOptions.UpdateAll:
                            default: return true;
                        }
                    }
                }
            }
            catch (Exception ex1)
            {
                // The exception is only logged, and execution falls through to the final false.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog("DocKIT - ValidateMetadataRule.", "Metadata validation", ex1.Message);
            }
            return false;
        }

        #endregion
    }
}
