/*
 * Prepares one remote library folder for processing. PrepareFolderItem runs a fixed chain of
 * steps, then evaluates the metadata rules, and either returns true or records a result and
 * returns false. One of those steps, ApplyFolderMetadata, finds the folder's row by full URL and
 * applies content type, row values, dates, created/modified-by data, approval status and mapped
 * column processing; another, ValidateRequiredColumns, adds messages for empty fields. The steps
 * pass data through instance state: de and en hold the matched row, MetadataValidationMessage and
 * ubryP collect warnings, dd marks missing values, and message fields paired with flags (RHTEP/dg,
 * em/dh, approvalStatusError/qsvqbZ) are later handed to SetErrorOrWarningMessage. Outside the ώ()
 * task type, the content type, date and created/modified-by steps first copy their settings from
 * cz into _taskSettings and are skipped when cz is null.
 */
using System;

namespace ListUpdaterEngine
{
    
    
    public partial class TaskRunnerCore : f, __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// Order matters here. The row match made first (de, en, matchingRows) is read by
        /// ApplyLookupRow, SetFolderDates, the approval switch and the mapped column calls. dj is
        /// reset after SetFolderDates has used it, so the approval step decides error versus
        /// warning afresh. For a Delete action only the lookup, hq and hr run.
        /// </summary>
        private void ApplyFolderMetadata(RemoteSiteModel.LibraryFolder e)
        {
            System.Data.DataRow[] matchingRows = null;
            // AfjeB is given the folder's full URL. A null or empty result is treated as no match,
            // and when several rows match only the first one is used.
            matchingRows = AfjeB(e.GetFullUrl());
            // Both branches record the match the same way; only this branch also passes the row to
            // CopySourceRow before hq runs.
            if (_taskType == a.y.um())
            {
                if (((matchingRows != null) 
                            && (matchingRows.Length != 0)))
                {
                    this.de = true;
                    this.en = matchingRows[0];
                    this.CopySourceRow(this.en);
                }
                else
                {
                    // When nothing matched and ImportedMetadataTable is also null, this method
                    // leaves de and en untouched, so they keep whatever values they held before
                    // the call.
                    if ((this.ImportedMetadataTable != null))
                    {
                        this.de = false;
                        this.ubryP = true;
                    }
                }
                this.hq(this.itemCreatedDate, this.dr, 0, this.ds, this.Rvpqe, this.du, "", this.itemAuthor, this.dt, this.listTemplateId, this.listBaseType, true);
            }
            else
            {
                if (((matchingRows != null) 
                            && (matchingRows.Length != 0)))
                {
                    this.de = true;
                    this.en = matchingRows[0];
                }
                else
                {
                    if ((this.ImportedMetadataTable != null))
                    {
                        this.de = false;
                        this.ubryP = true;
                    }
                }
                this.hq(this.itemCreatedDate, this.dr, 0, this.ds, this.Rvpqe, this.du, "", this.itemAuthor, this.dt, this.listTemplateId, this.listBaseType, true);
            }
            // hr runs after hq in both task types and before the Delete check, so it is the last
            // step a Delete action gets from this method.
            this.hr(e);
            // For a Delete action everything below is skipped: content type, row values, dates,
            // created/modified-by data, approval status and mapped column processing.
            if ((this._action != TaskRunnerCore.ItemActionOptions.Delete))
            {
                // In the other mode the content type settings are first copied from cz into _taskSettings,
                // and nothing is applied when cz is null.
                if ((this._taskSettings.GetTaskType() == a.y.ώ()))
                {
                    this.Hd6Am(e);
                }
                else
                {
                    if ((null != this.cz))
                    {
                        this._taskSettings.Metadata.FolderContentTypeOption = this.cz.MetadataSettings.FolderContentTypeOption;
                        this._taskSettings.Metadata.FolderContentType = this.cz.MetadataSettings.FolderContentType;
                        this.Hd6Am(e);
                    }
                }
                System.String rowMessage;
                // Row-driven values are only read when a row was matched. Any message is appended
                // to MetadataValidationMessage, and a non-empty MetadataValidationMessage marks the item as having warnings.
                if (((this.de 
                            && (this.en != null)))) {
                    // dd is an out argument, so ApplyLookupRow overwrites whatever dd held before.
                    // In this method ubryP is only ever set to true or kept, never cleared.
                    rowMessage = ApplyLookupRow(e, this.en, out this.dd);
                    this.MetadataValidationMessage = jv(this.MetadataValidationMessage, rowMessage);
                    this.ubryP = ((this.ubryP 
                                || (this.MetadataValidationMessage != string.Empty)));
                }
                if ((_taskType == a.y.ώ()))
                {
                    // SetFolderDates reads en and ImportedMetadataTable as left by the row match
                    // above, so this call must stay after the match.
                    this.SetFolderDates(e);
                }
                else
                {
                    if ((null != this.cz))
                    {
                        // The created and modified date settings are copied from cz before
                        // SetFolderDates reads them from _taskSettings.
                        this._taskSettings.Metadata.ImportFolderCreatedDate = this.cz.MetadataSettings.ImportFolderCreatedDate;
                        this._taskSettings.Metadata.FolderCreatedDateOptions = this.cz.MetadataSettings.FolderCreatedDateOptions;
                        this._taskSettings.Metadata.FolderCreatedDate = this.cz.MetadataSettings.FolderCreatedDate;
                        this._taskSettings.Metadata.ImportFolderModifiedDate = this.cz.MetadataSettings.ImportFolderModifiedDate;
                        this._taskSettings.Metadata.FolderModifiedDateOptions = this.cz.MetadataSettings.FolderModifiedDateOptions;
                        this._taskSettings.Metadata.FolderModifiedDate = this.cz.MetadataSettings.FolderModifiedDate;
                        this.SetFolderDates(e);
                    }
                }
                if ((_taskType == a.y.ώ()))
                {
                    this.im(e);
                }
                else
                {
                    if ((null != this.cz))
                    {
                        // All six created-by and modified-by settings are copied before im runs,
                        // so im is called only after _taskSettings holds the cz values. In this
                        // task type nothing is copied and im is skipped when cz is null.
                        this._taskSettings.Metadata.ImportFolderCreatedBy = this.cz.MetadataSettings.ImportFolderCreatedBy;
                        this._taskSettings.Metadata.FolderCreatedByOptions = this.cz.MetadataSettings.FolderCreatedByOptions;
                        this._taskSettings.Metadata.FolderCreatedBy = this.cz.MetadataSettings.FolderCreatedBy;
                        // The modified-by import flag is taken from the folder setting
                        // ImportFolderModifiedBy.
                        this._taskSettings.Metadata.ImportFolderModifiedBy = this.cz.MetadataSettings.ImportFolderModifiedBy;
                        this._taskSettings.Metadata.FolderModifiedByOptions = this.cz.MetadataSettings.FolderModifiedByOptions;
                        this._taskSettings.Metadata.FolderModifiedBy = this.cz.MetadataSettings.FolderModifiedBy;
                        this.im(e);
                    }
                }
                // These three are cleared after SetFolderDates has used dj for its date messages.
                // If they were not cleared here, a date warning would make an approval error count
                // as a warning, and qsvqbZ could carry an earlier item's error flag.
                this.approvalStatusError = "";
                this.dj = false;
                this.qsvqbZ = false;
                if ((_taskType == a.y.ώ()))
                {
                    // A non-empty result from iy skips the whole status switch below and is
                    // reported as an error with the alq prefix.
                    this.approvalStatusError = this.iy(true, this._destinationList);
                }
                else
                {
                    if ((null != this.cz))
                    {
                        // Here iy is called while _taskSettings still holds the earlier approval
                        // settings; the copied cz values are read only by the switch below. When
                        // cz is null in this task type, approvalStatusError stays empty and the
                        // switch runs on whatever approval settings _taskSettings already holds.
                        this.approvalStatusError = this.iy(true, this._destinationList);
                        this._taskSettings.Metadata.FolderContentApprovalStatus = this.cz.MetadataSettings.FolderContentApprovalStatus;
                        this._taskSettings.Metadata.FolderContentApprovalStatusColumnName = this.cz.MetadataSettings.FolderContentApprovalStatusColumnName;
                        this._taskSettings.Metadata.FolderApproverCommentsOption = this.cz.MetadataSettings.FolderApproverCommentsOption;
                        this._taskSettings.Metadata.FolderContentApprovalStatusComment = this.cz.MetadataSettings.FolderContentApprovalStatusComment;
                    }
                }
                try
                {
                    if ((this.approvalStatusError == ""))
                    {
                        switch (this._taskSettings.Metadata.FolderContentApprovalStatus)
                        {
                            // For Pending the status is set directly and ep is cleared. The
                            // comments switch below is skipped for Pending, so ep stays empty.
                            case Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Pending:
                                this.approvalStatusError = "";
                                this.eo = Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SPContentApprovalStatusType.Pending;
                                this.ep = "";
                                break;
                            // When no row matched, approvalStatusError, eo and ep all keep their earlier values
                            // for this option.
                            case Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.FromColumn:
                                if (((matchingRows != null) 
                                            && (matchingRows.Length != 0)))
                                {
                                    // The cell is read with ToString(), so a DBNull cell gives an
                                    // empty string, and that empty text is what gets passed to it.
                                    if (this.ImportedMetadataTable.Columns.Contains(this._taskSettings.Metadata.FolderContentApprovalStatusColumnName))
                                    {
                                        this.approvalStatusError = this.it(matchingRows[0][this._taskSettings.Metadata.FolderContentApprovalStatusColumnName].ToString(), true);
                                    }
                                    else
                                    {
                                        // A missing status column produces an error naming the
                                        // column, and eo is left at its earlier value.
                                        this.approvalStatusError = ((a.y.yo() 
                                                    + (this._taskSettings.Metadata.FolderContentApprovalStatusColumnName 
                                                    + a.y.yp())));
                                    }
                                    this.ep = "";
                                }
                                break;
                            default:
                                this.approvalStatusError = "";
                                // Any other status option is stored in eo as configured, with no
                                // lookup.
                                this.eo = this._taskSettings.Metadata.FolderContentApprovalStatus;
                                this.ep = "";
                                break;
                        }
                        if ((this._taskSettings.Metadata.FolderContentApprovalStatus != Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.Pending))
                        {
                            // The approver comment source is chosen only for non-Pending statuses;
                            // the status switch above has already set ep to empty for every branch
                            // except a FromColumn status with no row.
                            switch (this._taskSettings.Metadata.FolderApproverCommentsOption)
                            {
                                case Pelvera.DocKIT.Controls.ApproverCommentOptions.None:
                                    this.ep = "";
                                    break;
                                case Pelvera.DocKIT.Controls.ApproverCommentOptions.FromColumn:
                                    // When there is no row or the comment column is missing, ep
                                    // keeps the value set by the status switch above.
                                    if ((((matchingRows != null) 
                                                    && ((matchingRows.Length != 0) 
                                                    && this.ImportedMetadataTable.Columns.Contains(this._taskSettings.Metadata.FolderContentApprovalStatusComment)))))
                                    {
                                        this.ep = matchingRows[0][this._taskSettings.Metadata.FolderContentApprovalStatusComment].ToString();
                                    }
                                    break;
                                default:
                                    // Any other comment option passes the configured comment text
                                    // through iz.
                                    this.ep = this.iz(this._taskSettings.Metadata.FolderContentApprovalStatusComment, true);
                                    break;
                            }
                        }
                        // Example: a FromColumn status whose cell it rejects leaves an error. If
                        // cz names an alternate other than aje() and it accepts that alternate, dj
                        // becomes true and the text is replaced by a notice naming the alternate,
                        // which later reaches SetErrorOrWarningMessage with qsvqbZ false. If it
                        // also rejects the alternate, its message stays with dj false and becomes
                        // an error below.
                        if ((false == string.IsNullOrEmpty(this.approvalStatusError))) {
                            // Without cz there is no alternate status, and the warning branch is
                            // taken.
                            if ((this.cz != null) && (System.String.Equals(this.cz.MetadataSettings.AlternateFolderContentApprovalStatus, a.y.aje(), StringComparison.InvariantCultureIgnoreCase) != true))
                            {
                                this.approvalStatusError = this.it(this.cz.MetadataSettings.AlternateFolderContentApprovalStatus, true);
                                if (string.IsNullOrEmpty(this.approvalStatusError))
                                {
                                    this.dj = true;
                                    this.approvalStatusError = ((a.y.ajn() 
                                                    + (this.cz.MetadataSettings.AlternateFolderContentApprovalStatus + a.y.aln())));
                                }
                            }
                            else
                            {
                                this.dj = true;
                                // With no usable alternate, the text depends on a check on the
                                // destination list. Setting dj to true keeps this message out of
                                // the error path below.
                                if (this._destinationList.__n1c5b1d8e326d96069b1abf1a())
                                {
                                    this.approvalStatusError = a.y.alo();
                                }
                                else
                                {
                                    this.approvalStatusError = a.y.alp();
                                }
                            }
                        }
                        if (((false == string.IsNullOrEmpty(this.approvalStatusError)) 
                                    && (this.dj == false)))
                        {
                            // Only messages not marked by dj get the alq prefix and raise qsvqbZ,
                            // the flag paired with approvalStatusError in PrepareFolderItem.
                            this.approvalStatusError = jv(a.y.alq(), this.approvalStatusError);
                            this.qsvqbZ = true;
                        }
                    }
                    else
                    {
                        // This branch handles a non-empty result from iy, which is always treated
                        // as an error.
                        this.approvalStatusError = jv(a.y.alq(), this.approvalStatusError);
                        this.qsvqbZ = true;
                    }
                }
                catch (System.Exception ex)
                {
                    // Any failure in the approval step is logged and swallowed, so
                    // approvalStatusError, eo, ep and qsvqbZ keep whatever they held when the
                    // exception occurred.
                    Pelvera.Windows.Application.Logging.IErrorLogWriter writer = Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter;
                    System.String category = a.y.xz();
                    System.String message = a.y.alr();
                    object[] args = new object[2];
                    args[0] = a.y.als();
                    args[1] = ex.Message;
                    writer.WriteToLog(category, message, args);
                }
                {
                    // The two scans below run in order, first PreProcessData and then Y3zlt, and
                    // each is given en even when de is false. When cz is null neither call runs.
                    System.String firstColumnMessage = "";
                    System.Boolean firstColumnTypeFound = false;
                    if ((null != this.cz))
                    {
                        // PreProcessData runs only if at least one mapped column has the first type. The
                        // loop stops at the first match.
                        foreach (Pelvera.DocKIT.Controls.MappingColumns mappedColumn in this.cz.ColumnMapping.Columns)
                        {
                            if ((System.String.Equals(mappedColumn.type, a.y.ayq(), StringComparison.InvariantCultureIgnoreCase) == true))
                            {
                                firstColumnTypeFound = true;
                                break;
                            }
                        }
                    }
                    if ((firstColumnTypeFound == true))
                    {
                        // dd is overwritten again here. After this block, dd reflects whichever of
                        // ApplyLookupRow, PreProcessData and Y3zlt ran last.
                        firstColumnMessage = PreProcessData(e, this.en, out this.dd);
                        this.MetadataValidationMessage = jv(this.MetadataValidationMessage, firstColumnMessage);
                        this.ubryP = ((this.ubryP 
                                    || (this.MetadataValidationMessage != string.Empty)));
                    }
                    System.String secondColumnMessage = "";
                    System.Boolean secondColumnTypeFound = false;
                    if ((null != this.cz))
                    {
                        // A column mapping that holds columns of both types triggers both calls,
                        // and each message goes through jv onto MetadataValidationMessage.
                        foreach (Pelvera.DocKIT.Controls.MappingColumns mappedColumn in this.cz.ColumnMapping.Columns)
                        {
                            if ((System.String.Equals(mappedColumn.type, a.y.aaj(), StringComparison.InvariantCultureIgnoreCase) == true))
                            {
                                secondColumnTypeFound = true;
                                break;
                            }
                        }
                    }
                    if ((secondColumnTypeFound == true))
                    {
                        secondColumnMessage = Y3zlt(e, this.en, out this.dd);
                        this.MetadataValidationMessage = jv(this.MetadataValidationMessage, secondColumnMessage);
                        this.ubryP = ((this.ubryP 
                                    || (this.MetadataValidationMessage != string.Empty)));
                    }
                }
            }
        }
        
        /// <summary>
        /// For each destination field that passes the filter below and has no value on the folder,
        /// this adds a message, sets dd and raises ubryP. Nothing is checked when gs is null. Any
        /// exception is logged and swallowed, and messages added before the failure are kept.
        /// </summary>
        private void ValidateRequiredColumns(RemoteSiteModel.LibraryFolder e)
        {
            // If the message so far is non-empty and does not end with ε, aag is appended before
            // any entries from this method are added.
            if (((this.MetadataValidationMessage != string.Empty) 
                        && (false == this.MetadataValidationMessage.EndsWith(a.y.ε()))))
            {
                this.MetadataValidationMessage = (this.MetadataValidationMessage + a.y.aag());
            }
            try
            {
                if ((this.gs != null))
                {
                    foreach (RemoteSiteModel.RemoteListField mappedColumn in this._destinationList.GetListFields())
                    {
                        // A column is checked only if it is non-null, q4CKF() is true, it is
                        // listed in gs, GetDefaultValue() is empty, and it is not already a value in
                        // _listCache.ayi.
                        if (((((mappedColumn != null) 
                                        && (mappedColumn.q4CKF() == true)) 
                                        && (((this.gs.FieldNames.Contains(mappedColumn.GetInternalName()) == true) 
                                        && (string.Equals(mappedColumn.GetDefaultValue(), string.Empty, StringComparison.Ordinal) == true)))) 
                                        && (this._listCache.ayi.ContainsValue(mappedColumn) == false)))
                        {
                            // The folder is checked for null here, so a null e adds no messages.
                            // Fields are looked up on the folder by internal name, not display
                            // name.
                            if (((e != null) 
                                        && (this.IsFieldValueEmpty(e, mappedColumn.GetInternalName()) == true)))
                            {
                                this.dd = true;
                                if (((this.MetadataValidationMessage != string.Empty) 
                                            && (false == this.MetadataValidationMessage.EndsWith(a.y.ε()))))
                                {
                                    this.MetadataValidationMessage = (this.MetadataValidationMessage + a.y.ε());
                                }
                                // Each entry is ys, then the display name, then alk, and it is
                                // separated from earlier text by ε. Example: two empty fields
                                // produce two such entries joined by ε, and dd ends up true.
                                this.MetadataValidationMessage = (this.MetadataValidationMessage + (a.y.ys() + (mappedColumn.GetDisplayName() + a.y.alk())));
                                this.ubryP = ((this.ubryP 
                                            || (this.MetadataValidationMessage != string.Empty)));
                            }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                Pelvera.Windows.Application.Logging.IErrorLogWriter writer = Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter;
                System.String category = a.y.xr();
                System.String message = a.y.all();
                object[] args = new object[2];
                args[0] = a.y.alm();
                args[1] = ex.Message;
                writer.WriteToLog(category, message, args);
            }
        }
        
        /// <summary>
        /// Returns true when the folder's list item property for fieldName is null or its
        /// ToString() is empty. Example: a value of 0 gives "0" and returns false. Any exception,
        /// including one from a null e or from the property lookup, is logged and also returns
        /// true, so a failed lookup is reported as a missing value.
        /// </summary>
        private System.Boolean IsFieldValueEmpty(RemoteSiteModel.LibraryFolder e, System.String fieldName)
        {
            System.Boolean isEmpty = true;
            try
            {
                isEmpty = ((((null == e.GetListItemProperties()[fieldName]) 
                            || (System.String.IsNullOrEmpty(e.GetListItemProperties()[fieldName].ToString()) == true)) 
                            == true));
            }
            catch (System.Exception ex)
            {
                isEmpty = true;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.ahw(), a.y.alj(), ex.Message);
            }
            return isEmpty;
        }
        
        /// <summary>
        /// Runs the whole preparation for one folder item. Returns false when the item must be
        /// skipped; the skip paths call WriteItemResult and UpdateImportProcessUI before returning.
        /// </summary>
        private System.Boolean PrepareFolderItem(RemoteSiteModel.LibraryFolder e)
        {
            // These steps run in a fixed order. ValidateRequiredColumns appends to
            // MetadataValidationMessage after ApplyFolderMetadata and hp, so its entries come last
            // in the message.
            this.io();
            this.je(e);
            this.ip(e);
            this.pXiaR();
            this.ApplyFolderMetadata(e);
            this.hp();
            this.ValidateRequiredColumns(e);
            // ruleResult starts as ErrorOccurred, so any path that does not call hs is handled as
            // a rule error if db ends up false.
            TaskRunnerCore.MetadataRuleValidationResult ruleResult = TaskRunnerCore.MetadataRuleValidationResult.ErrorOccurred;
            System.String ruleMessage = "";
            // Rules are evaluated only when cu or ZISES is set and umLokZ is true. When neither cu
            // nor ZISES is set, db is set to true and the rules do not block the item.
            if ((((this.cu == true) 
                        || (this.ZISES == true)))) {
                if ((this.umLokZ == true))
                {
                    ruleResult = this.hs(out ruleMessage);
                    if ((ruleResult == TaskRunnerCore.MetadataRuleValidationResult.Satisfied))
                    {
                        // A Satisfied result sets db only when either ImportIfRuleSatisfied flag
                        // is true; otherwise db keeps the value it had before this method, which
                        // does not reset it.
                        if (((this._taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied == true) 
                                    || (this._taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied == true)))
                        {
                            this.db = true;
                        }
                    }
                    else if ((ruleResult == TaskRunnerCore.MetadataRuleValidationResult.Unsatisfied))
                    {
                        // For an Unsatisfied result, the ώ() task type picks the delete or update
                        // rule settings by _action, and other task types always use the update
                        // settings. Example: _action Delete with
                        // DeleteRuleSettings.ImportIfRuleSatisfied false sets db to true.
                        if ((_taskType == a.y.ώ()))
                        {
                            if ((this._action == TaskRunnerCore.ItemActionOptions.Delete))
                            {
                                if ((this._taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied == false))
                                {
                                    this.db = true;
                                }
                            }
                            else
                            {
                                if ((this._taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied == false))
                                {
                                    this.db = true;
                                }
                            }
                        }
                        else
                        {
                            if ((this._taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied == false))
                            {
                                this.db = true;
                            }
                        }
                    }
                    else if ((ruleResult == TaskRunnerCore.MetadataRuleValidationResult.ErrorOccurred))
                    {
                        this.db = false;
                    }
                }
                else
                {
                    // When umLokZ is false, no rule is evaluated and db is left unchanged.
                    // ruleResult stays ErrorOccurred, so a false db here gives result -704 with
                    // _prepareInternalRuleError as the remark.
                    this.umLokZ = false;
                }
            }
            else
            {
                this.db = true;
            }
            if ((this.db == false))
            {
                if ((ruleResult == TaskRunnerCore.MetadataRuleValidationResult.ErrorOccurred))
                {
                    // -704 marks a rule evaluation error; the remark is hs's message when hs ran.
                    this.ResultNumber = -704;
                    this._actionStatus = a.y.ald();
                    if ((this.umLokZ == true))
                    {
                        this.ResultRemarks = ruleMessage;
                    }
                    else
                    {
                        this.ResultRemarks = this._prepareInternalRuleError;
                    }
                }
                else
                {
                    // Any other outcome that leaves db false gives result 20 and is counted in fq.
                    // Example: Unsatisfied with ImportIfRuleSatisfied true and db false from
                    // before gives 20.
                    this.ResultNumber = 20;
                    this._actionStatus = a.y.ale();
                    this.fq = (this.fq + 1);
                }
            }
            // Each message and flag pair set during the steps above is handed over here, including
            // the created and modified date pairs from SetFolderDates and the approval pair from
            // ApplyFolderMetadata.
            SetErrorOrWarningMessage(el, df);
            SetErrorOrWarningMessage(approvalStatusError, qsvqbZ);
            SetErrorOrWarningMessage(RHTEP, dg);
            SetErrorOrWarningMessage(em, dh);
            SetErrorOrWarningMessage(_createdByErrorDescription, _isCreatedByError);
            SetErrorOrWarningMessage(_modifiedByErrorDescription, di);
            // When the folder had no row in a non-null metadata table, the message gets one of two
            // prefixes. alf is used when the item will be skipped or has missing values (db false,
            // dd or dc), and alg is used otherwise.
            if (((this.ubryP == true) 
                        && ((this.de == false) 
                        && (this.ImportedMetadataTable != null)))) {
                if (((this.db == false) 
                            || ((this.dd == true) 
                            || (this.dc == true)))) {
                    this.MetadataValidationMessage = jv(a.y.alf(), this.MetadataValidationMessage);
                }
                else {
                    this.MetadataValidationMessage = jv(a.y.alg(), this.MetadataValidationMessage);
                }
            }
            if (((this.ubryP == true) 
                        && (this.MetadataValidationMessage != string.Empty)))
            {
                // gh is set only when a row matched, and this method never clears it, so it stays
                // true for later items.
                if ((false == this.gh))
                {
                    if ((this.de == true))
                    {
                        this.gh = true;
                    }
                }
                // ResultRemarks gets an ε separator before the alh-prefixed message is added. jc
                // receives en as ApplyFolderMetadata left it, which may not belong to this folder
                // when de is false.
                if (((this.ResultRemarks != string.Empty) 
                            && (false == this.ResultRemarks.EndsWith(a.y.ε()))))
                {
                    this.ResultRemarks = (this.ResultRemarks + a.y.ε());
                }
                this.ResultRemarks = (this.ResultRemarks + (a.y.alh() + this.MetadataValidationMessage));
                jc(this.en, this.MetadataValidationMessage);
            }
            // HasBlockingWarnings forces a skip even when the rules allow import.
            if (((this.db == false) 
                        || (this.HasBlockingWarnings == true))) {
                // Both skip paths call WriteItemResult and UpdateImportProcessUI. A blocked item
                // does not reach the dd check below, so it keeps result -704 or 20, or whatever
                // ResultNumber held if db was already false and no rule error was set.
                this.WriteItemResult();
                this.UpdateImportProcessUI();
                return false;
            }
            else {
                // A missing required value rejects the item with code -800 and counts it in _fileErrors.
                // Warnings gathered so far are replaced by a fixed message.
                if ((this.dd == true))
                {
                    this._fileErrors = (this._fileErrors + 1);
                    this.ResultNumber = -800;
                    this._actionStatus = a.y.ack();
                    this.ResultRemarks = a.y.ali();
                    this.errorDetails = string.Empty;
                    this.WriteItemResult();
                    this.UpdateImportProcessUI();
                    return false;
                }
            }
            // Returning true means no result was written in this method for the item.
            return true;
        }
        
        /// <summary>
        /// Chooses a converter by the column's field type name and returns its text, with
        /// importedColumnType reported through the out parameter. The fallback branch stages
        /// importedColumnType with StageMetadataValue, and the akx branch writes akz plus the type
        /// with SetPropertyValue. The first two branches write nothing to the folder in this
        /// method.
        /// </summary>
        private System.String ConvertColumnValue(RemoteSiteModel.LibraryFolder e, RemoteSiteModel.RemoteListField column, System.String value, out System.String importedColumnType)
        {
            System.String columnTypeText = string.Empty;
            System.String result = string.Empty;
            // This is assigned before the try so the out parameter has a value even when an
            // exception is caught.
            importedColumnType = string.Empty;
            try
            {
                // Type names are compared with string ==, which is ordinal and case-sensitive, and
                // GetFieldTypeName is called again for each comparison.
                if ((column.GetFieldTypeName() == a.y.aku()))
                {
                    result = this.uBzz8Z(e, column, value, out importedColumnType);
                }
                else
                {
                    if ((((column.GetFieldTypeName() == a.y.akv()) 
                                || (column.GetFieldTypeName() == a.y.akw()))))
                    {
                        result = this.hk(e, column, value, out importedColumnType);
                    }
                    else
                    {
                        if ((column.GetFieldTypeName() == a.y.akx()))
                        {
                            result = this.hf(value, out importedColumnType);
                            // The aky suffix is added only to a non-empty result, but the property
                            // below is written even when the result is empty.
                            if ((System.String.IsNullOrEmpty(result) == false))
                            {
                                result = (result + a.y.aky());
                            }
                            // Example: if hf reports type T, the folder property named by the
                            // column's internal name gets akz followed by T.
                            columnTypeText = (a.y.akz() + importedColumnType);
                            e.SetPropertyValue(column.GetInternalName(), columnTypeText);
                        }
                        else
                        {
                            System.String columnType = column.GetFieldTypeName();
                            if ((columnType != null))
                            {
                                if (((columnType == a.y.td()) 
                                            || ((columnType == a.y.ala()) 
                                            || (columnType == a.y.alb()))))
                                {
                                    // For the three listed type names, SetSpecialFieldValue is
                                    // called with DateTimeKind.Local before GetCompiledValue runs.
                                    e.SetSpecialFieldValue(column.GetInternalName(), System.DateTimeKind.Local);
                                }
                            }
                            // GetCompiledValue fills importedColumnType and columnTypeText through
                            // ref. importedColumnType, not result, is what gets staged for the
                            // column.
                            result = column.GetCompiledValue(value, ref importedColumnType, ref columnTypeText, false);
                            e.StageMetadataValue(column.GetInternalName(), importedColumnType);
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // On any failure, including a null column, the exception message is returned in
                // place of a converted value and logged. importedColumnType keeps whatever value
                // it had when the failure occurred.
                result = ex.Message;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.aiv(), a.y.alc(), ex.Message);
            }
            return result;
        }
        
        /// <summary>
        /// Computes the created date and then the modified date. Each is handled only when its
        /// Import flag is set, and each follows the same sequence: service check, choice of value
        /// by option, optional alternate fallback, message and flag, then staging when the web
        /// check passes. The created date reports through RHTEP and dg; the modified date reports
        /// through em and dh.
        /// </summary>
        private void SetFolderDates(RemoteSiteModel.LibraryFolder e)
        {
            if ((this._taskSettings.Metadata.ImportFolderCreatedDate == true))
            {
                System.String createdValue = "";
                System.String createdError = "";
                // Both dates start with dj false, so a date message is flagged as an error unless
                // an alternate value marks it as a warning.
                this.dj = false;
                this.dg = false;
                this.RHTEP = "";
                // A non-empty service check result skips the whole computation and nothing is
                // staged. It is always recorded as an error with dg true, and no alternate is
                // tried.
                createdError = this.CheckServiceStatusForSystemDate(false, true);
                if ((System.String.IsNullOrEmpty(createdError) == true))
                {
                    switch (this._taskSettings.Metadata.FolderCreatedDateOptions)
                    {
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.Now:
                            // Now is local time. It reaches the list through _folderTimeCreated
                            // only while _folderTimeCreatedUtc equals MinValue.
                            this._folderTimeCreated = System.DateTime.Now;
                            break;
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.Manual:
                            this._folderTimeCreated = System.DateTime.MinValue;
                            try
                            {
                                // The manual text is parsed with the current culture, so the same
                                // string can give different dates under different regional
                                // settings. On failure the error is kept and the date falls back
                                // to Now.
                                this._folderTimeCreated = System.DateTime.Parse(this._taskSettings.Metadata.FolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (System.Exception ex)
                            {
                                createdError = ((a.y.akj() 
                                            + (ex.Message 
                                            + (a.y.akk() 
                                            + (this._taskSettings.Metadata.FolderCreatedDate + a.y.yt())))));
                                this._folderTimeCreated = System.DateTime.Now;
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.FromColumn:
                            // With no matched row, _folderTimeCreated stays MinValue. Later this writes
                            // MinValue as the created date.
                            this._folderTimeCreated = System.DateTime.MinValue;
                            if ((null != this.en))
                            {
                                // A missing column puts the current time, as text, in place of the
                                // cell value and records an error. ParseExact below can then fail
                                // on that text and replace the error with a parse message.
                                if (this.ImportedMetadataTable.Columns.Contains(this._taskSettings.Metadata.FolderCreatedDate))
                                {
                                    createdValue = this.en[this._taskSettings.Metadata.FolderCreatedDate].ToString();
                                }
                                else
                                {
                                    createdValue = System.DateTime.Now.ToString();
                                    createdError = ((a.y.yo() 
                                                + (this._taskSettings.Metadata.FolderCreatedDate 
                                                + a.y.yp())));
                                }
                                // The format is DateFormat, zd and TimeFormat joined together. If
                                // it trims to nothing, culture-based Parse is used; otherwise the
                                // cell text must match the trimmed format exactly under the
                                // invariant culture.
                                System.String createdFormat = (this._taskSettings.Lookup.DateFormat 
                                            + (a.y.zd() + this._taskSettings.Lookup.TimeFormat));
                                try
                                {
                                    if ((createdFormat.Trim() == string.Empty))
                                    {
                                        this._folderTimeCreated = System.DateTime.Parse(createdValue, System.Globalization.CultureInfo.CurrentCulture);
                                    }
                                    else
                                    {
                                        this._folderTimeCreated = System.DateTime.ParseExact(createdValue, createdFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    createdError = ((a.y.ys() 
                                                + (this._taskSettings.Metadata.FolderCreatedDate 
                                                + (a.y.akl() 
                                                + (ex.Message 
                                                + (a.y.zd() 
                                                + Pelvera.Windows.Application.Text.StringFormat.Quotes(createdValue)))))));
                                    this._folderTimeCreated = System.DateTime.Now;
                                }
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.FormField:
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.CE:
                            System.String createdFieldText = "";
                            try
                            {
                                // Only FormField and CE set _folderTimeCreatedUtc in this method,
                                // taking the folder's own created time. A failure resets it to
                                // MinValue, so the local value is staged instead.
                                this._folderTimeCreatedUtc = e.GetTimeCreated();
                            }
                            catch (System.Exception ex)
                            {
                                createdError = ((a.y.akj() 
                                            + (ex.Message 
                                            + (a.y.akk() 
                                            + (createdFieldText + a.y.yt())))));
                                this._folderTimeCreatedUtc = System.DateTime.MinValue;
                            }
                            break;
                        default:
                            // An unrecognised option gives an error naming the option, and the
                            // date fields are left as they were.
                            createdError = (a.y.ajt() 
                                        + (this._taskSettings.Metadata.FolderCreatedDateOptions.ToString() + a.y.akm()));
                            break;
                    }
                    // The alternate created date is tried only in the um() task type with cz set.
                    // In other task types every error keeps dj false and becomes an error with dg
                    // true.
                    if ((((false == System.String.IsNullOrEmpty(createdError)) 
                                && (null != this.cz) 
                                && (_taskType == a.y.um()))))
                    {
                        if ((System.String.Equals(this.cz.MetadataSettings.AlternateFolderCreatedDate, a.y.aje(), StringComparison.InvariantCultureIgnoreCase) != true))
                        {
                            this._folderTimeCreated = System.DateTime.MinValue;
                            try
                            {
                                // Success clears the error, and the text is then replaced by a
                                // notice naming the alternate, with dj marking it as a warning.
                                // Failure leaves _folderTimeCreated at MinValue and keeps an error
                                // with dj false.
                                this._folderTimeCreated = System.DateTime.Parse(this.cz.MetadataSettings.AlternateFolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
                                createdError = string.Empty;
                            }
                            catch (System.Exception ex)
                            {
                                this._folderTimeCreated = System.DateTime.MinValue;
                                createdError = ((a.y.akj() 
                                            + (ex.Message 
                                            + (a.y.akk() 
                                            + (this.cz.MetadataSettings.AlternateFolderCreatedDate + a.y.akn())))));
                            }
                            if ((string.IsNullOrEmpty(createdError) == true))
                            {
                                createdError = ((a.y.ajn() 
                                            + (this.cz.MetadataSettings.AlternateFolderCreatedDate + a.y.ako())));
                                this.dj = true;
                            }
                        }
                        else
                        {
                            // When the alternate equals aje(), the date is not changed: the notice
                            // names today's short date as a warning, and _folderTimeCreated keeps
                            // the value the switch left.
                            this.dj = true;
                            createdError = ((a.y.ajn() 
                                        + (System.DateTime.Now.ToShortDateString() + a.y.ako())));
                        }
                    }
                    // Example: FromColumn with an unparsable cell, in the um() task type with a
                    // parsable alternate, ends with RHTEP holding the alternate notice and dg
                    // false.
                    if ((string.IsNullOrEmpty(createdError) == false))
                    {
                        if ((this.dj == true))
                        {
                            this.RHTEP = createdError;
                        }
                        else
                        {
                            this.RHTEP = jv(a.y.akp(), createdError);
                            this.dg = true;
                        }
                    }
                    // When _folderTimeCreatedUtc is MinValue the created value is written as Unspecified and the kind
                    // is then reset to Utc. A field value is written as Utc.
                    if ((e.GetWeb().__n3bb7b983834f2523ff7a01f9() == true))
                    {
                        RemoteSiteModel.RemoteListField createdColumn = this._destinationList.GetListFields().GetByInternalNameOrTitle(a.y.ahl());
                        if ((this._folderTimeCreatedUtc.CompareTo(System.DateTime.MinValue) == 0))
                        {
                            this._destinationList.SetDateTimeKind(System.DateTimeKind.Unspecified);
                            e.GetListItems().StageMetadataValue(createdColumn, this._folderTimeCreated.ToString(a.y.akq()));
                            this._destinationList.SetDateTimeKind(System.DateTimeKind.Utc);
                        }
                        else
                        {
                            this._destinationList.SetDateTimeKind(System.DateTimeKind.Utc);
                            e.GetListItems().StageMetadataValue(createdColumn, this._folderTimeCreatedUtc.ToString(a.y.akq()));
                        }
                    }
                }
                else
                {
                    this.RHTEP = jv(a.y.akp(), createdError);
                    this.dg = true;
                }
            }
            // The modified date uses its own options, alternate and messages. dj is reset again,
            // so a warning from the created date does not mark a modified-date error as a warning.
            if ((this._taskSettings.Metadata.ImportFolderModifiedDate == true))
            {
                System.String modifiedValue = "";
                System.String modifiedError = "";
                this.dj = false;
                this.dh = false;
                this._modifiedByErrorDescription = "";
                modifiedError = this.CheckServiceStatusForSystemDate(false, false);
                if ((System.String.IsNullOrEmpty(modifiedError) == true))
                {
                    switch (this._taskSettings.Metadata.FolderModifiedDateOptions)
                    {
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.Now:
                            this._folderTimeLastModified = System.DateTime.Now;
                            break;
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.Manual:
                            this._folderTimeLastModified = System.DateTime.MinValue;
                            try
                            {
                                // As with the created date, the manual text is parsed with the
                                // current culture and falls back to Now on failure.
                                this._folderTimeLastModified = System.DateTime.Parse(this._taskSettings.Metadata.FolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                            }
                            catch (System.Exception ex)
                            {
                                modifiedError = ((a.y.akj() 
                                            + (ex.Message 
                                            + (a.y.akk() 
                                            + (this._taskSettings.Metadata.FolderModifiedDate + a.y.yt())))));
                                this._folderTimeLastModified = System.DateTime.Now;
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.FromColumn:
                            // Unlike the created date, a missing row leaves the modified date at
                            // Now; a parse failure also falls back to Now.
                            this._folderTimeLastModified = System.DateTime.Now;
                            if ((null != this.en))
                            {
                                if (this.ImportedMetadataTable.Columns.Contains(this._taskSettings.Metadata.FolderModifiedDate))
                                {
                                    modifiedValue = this.en[this._taskSettings.Metadata.FolderModifiedDate].ToString();
                                }
                                else
                                {
                                    modifiedValue = System.DateTime.Now.ToString();
                                    modifiedError = ((a.y.yo() 
                                                + (this._taskSettings.Metadata.FolderModifiedDate 
                                                + a.y.yp())));
                                }
                                System.String modifiedFormat = (this._taskSettings.Lookup.DateFormat 
                                            + (a.y.zd() + this._taskSettings.Lookup.TimeFormat));
                                try
                                {
                                    if ((modifiedFormat.Trim() == string.Empty))
                                    {
                                        this._folderTimeLastModified = System.DateTime.Parse(modifiedValue, System.Globalization.CultureInfo.CurrentCulture);
                                    }
                                    else
                                    {
                                        this._folderTimeLastModified = System.DateTime.ParseExact(modifiedValue, modifiedFormat.Trim(), System.Globalization.CultureInfo.InvariantCulture);
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    modifiedError = ((a.y.ys() 
                                                + (this._taskSettings.Metadata.FolderModifiedDate 
                                                + (a.y.akl() 
                                                + (ex.Message 
                                                + (a.y.zd() 
                                                + Pelvera.Windows.Application.Text.StringFormat.Quotes(modifiedValue)))))));
                                    this._folderTimeLastModified = System.DateTime.Now;
                                }
                            }
                            break;
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.FormField:
                        case Pelvera.DocKIT.Controls.SystemDateUpdateOptions.CE:
                            System.String modifiedFieldText = "";
                            try
                            {
                                // Only FormField and CE set _folderTimeLastModifiedUtc in this
                                // method; a failure resets it to MinValue so the local value is
                                // staged.
                                this._folderTimeLastModifiedUtc = e.GetTimeModified();
                            }
                            catch (System.Exception ex)
                            {
                                modifiedError = ((a.y.akj() 
                                            + (ex.Message 
                                            + (a.y.akk() 
                                            + (modifiedFieldText + a.y.yt())))));
                                this._folderTimeLastModifiedUtc = System.DateTime.MinValue;
                            }
                            break;
                        default:
                            modifiedError = (a.y.ajt() 
                                        + (this._taskSettings.Metadata.FolderModifiedDateOptions.ToString() + a.y.akr()));
                            break;
                    }
                    // The same alternate rule as for the created date applies, using
                    // AlternateFolderModifiedDate and aks, again only in the um() task type with
                    // cz set.
                    if ((((false == System.String.IsNullOrEmpty(modifiedError)) 
                                && (null != this.cz) 
                                && (_taskType == a.y.um()))))
                    {
                        if ((System.String.Equals(this.cz.MetadataSettings.AlternateFolderModifiedDate, a.y.aje(), StringComparison.InvariantCultureIgnoreCase) != true))
                        {
                            this._folderTimeLastModified = System.DateTime.MinValue;
                            try
                            {
                                this._folderTimeLastModified = System.DateTime.Parse(this.cz.MetadataSettings.AlternateFolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
                                modifiedError = string.Empty;
                            }
                            catch (System.Exception ex)
                            {
                                this._folderTimeLastModified = System.DateTime.MinValue;
                                modifiedError = ((a.y.akj() 
                                            + (ex.Message 
                                            + (a.y.akk() 
                                            + (this.cz.MetadataSettings.AlternateFolderModifiedDate + a.y.akn())))));
                            }
                            if ((string.IsNullOrEmpty(modifiedError) == true))
                            {
                                modifiedError = ((a.y.ajn() 
                                            + (this.cz.MetadataSettings.AlternateFolderModifiedDate + a.y.aks())));
                                this.dj = true;
                            }
                        }
                        else
                        {
                            this.dj = true;
                            modifiedError = ((a.y.ajn() 
                                        + (System.DateTime.Now.ToShortDateString() + a.y.aks())));
                        }
                    }
                    if ((string.IsNullOrEmpty(modifiedError) == false))
                    {
                        // A warning is stored in em as it stands, with dh false; an error gets the
                        // akt prefix and sets dh to true.
                        if ((this.dj == true))
                        {
                            this.em = modifiedError;
                        }
                        else
                        {
                            this.em = jv(a.y.akt(), modifiedError);
                            this.dh = true;
                        }
                    }
                    // This uses the same web check and DateTimeKind switching as the created date,
                    // and writes to the field found by ua() in the akq format.
                    if ((e.GetWeb().__n3bb7b983834f2523ff7a01f9() == true))
                    {
                        RemoteSiteModel.RemoteListField modifiedColumn = this._destinationList.GetListFields().GetByInternalNameOrTitle(a.y.ua());
                        if ((this._folderTimeLastModifiedUtc.CompareTo(System.DateTime.MinValue) == 0))
                        {
                            this._destinationList.SetDateTimeKind(System.DateTimeKind.Unspecified);
                            e.GetListItems().StageMetadataValue(modifiedColumn, this._folderTimeLastModified.ToString(a.y.akq()));
                            this._destinationList.SetDateTimeKind(System.DateTimeKind.Utc);
                        }
                        else
                        {
                            this._destinationList.SetDateTimeKind(System.DateTimeKind.Utc);
                            e.GetListItems().StageMetadataValue(modifiedColumn, this._folderTimeLastModifiedUtc.ToString(a.y.akq()));
                        }
                    }
                }
                else
                {
                    // A failed service check records an error and stages no modified date.
                    this.dh = true;
                    this.em = jv(a.y.akt(), modifiedError);
                }
            }
        }
    }
}
