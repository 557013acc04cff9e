/*
 * Runs a row-by-row update or delete pass that reads each row of a batch or update file and
 * applies it to a destination list. UpdateProcess first calls PrepareUpdateProcess and
 * BeginUpdateProcess, which load the mapping settings and set the row count and the progress step.
 * For each row it then reads one DataRow, chooses _action and the folder options, and opens or
 * reuses _destinationList. After that it resolves _referenceField, locates the target through ku
 * and hands it to kw, and it calls EndUpdateProcess once at the end. ValidateMetadataRule and
 * ValidateDeleteRule test the single row _metadataRuleRow against filter expressions. Many
 * instance fields carry over from one row to the next, among them the open list, the reference
 * field, rowAction, _action and any changes made to _taskSettings.
 */
namespace ListUpdaterEngine
{
    using __nd696e69bc17857f94b8e2375;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Globalization;
    using System.IO;
    using System.Net;
    using System.Text.RegularExpressions;
    using System.Windows.Forms;
    using Pelvera.DocKIT.AllList;
    using Pelvera.DocKIT.AllList.Updating;
    using Pelvera.DocKIT.AllList.Updating.Model;
    using Pelvera.Windows.Application.ControlExtensions.HelperComponents;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.Windows.Application.IO;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.Text;
    using Pelvera.Windows.Application.Usage;
    using Pelvera.Windows.Application.XmlAccessibility;

    public partial class TaskRunnerCore : n, C0mct
    {
        /// <summary>
        /// Loads only the current row _metadataRuleRow into RuleConditionTable, then checks whether a row filter matches
        /// it. Exactly one match gives Satisfied, anything else gives NotSatisfied. ErrorOccurred
        /// is returned when RuleConditionTable is null, when the mode or action has no filter branch, or when
        /// the filter throws.
        /// </summary>
        private MetadataRuleValidationResult ValidateMetadataRule(out string message)
        {
            // The result starts as ErrorOccurred, so any path that assigns nothing reports an
            // error and not a pass. Besides the cases in the summary, this also happens when ga is
            // empty in the UpdateAll or UpdateOrCreate branch, or outside the Ћ mode.
            MetadataRuleValidationResult result = MetadataRuleValidationResult.ErrorOccurred;
            // message stays empty on every path except the catch, including NotSatisfied, so
            // callers only receive text when a filter throws.
            message = "";
            if (RuleConditionTable != null)
            {
                try
                {
                    // Clearing first leaves the table with at most the one row added below, so a
                    // Select count of 1 can only mean that this row matched.
                    RuleConditionTable.Rows.Clear();
                    // When _metadataRuleRow is null the table stays empty, each Select returns no
                    // rows, and any branch that runs a filter yields NotSatisfied.
                    if (_metadataRuleRow != null)
                    {
                        RuleConditionTable.Rows.Add(_metadataRuleRow);
                        // AcceptChanges commits the newly added row, so its RowState is Unchanged
                        // before any filter reads it.
                        _metadataRuleRow.AcceptChanges();
                    }
                    if (_taskType == b.y.Ћ())
                    {
                        // In the Ћ mode only UpdateAll and UpdateOrCreate are tested against ga,
                        // and Delete is tested against deleteRuleFilter. Every other action, such
                        // as Update or CreateNew, leaves ErrorOccurred.
                        if (_action == ItemActionOptions.UpdateAll || _action == ItemActionOptions.UpdateOrCreate)
                        {
                            // An empty ga skips the test completely, so the caller gets
                            // ErrorOccurred here, not Satisfied.
                            if (ga != string.Empty)
                            {
                                // DataTable.Select evaluates ga as a DataColumn filter expression.
                                // A syntax error or an unknown column name throws, and the catch
                                // below turns that into ErrorOccurred.
                                DataRow[] rows = RuleConditionTable.Select(ga);
                                // With a single row in the table, Length 1 means the row passed
                                // the filter, and an empty array means it failed.
                                if ((rows != null) && (rows.Length == 1))
                                {
                                    result = MetadataRuleValidationResult.Satisfied;
                                }
                                else
                                {
                                    result = MetadataRuleValidationResult.NotSatisfied;
                                }
                            }
                        }
                        else if (_action == ItemActionOptions.Delete && deleteRuleFilter != string.Empty)
                        {
                            // This is the same one-row test as the update branch, with
                            // deleteRuleFilter as the expression.
                            DataRow[] rows = RuleConditionTable.Select(deleteRuleFilter);
                            if ((rows != null) && (rows.Length == 1))
                            {
                                result = MetadataRuleValidationResult.Satisfied;
                            }
                            else
                            {
                                result = MetadataRuleValidationResult.NotSatisfied;
                            }
                        }
                    }
                    else
                    {
                        // Outside the Ћ mode the action is never consulted. A Delete row is
                        // therefore tested against ga or rowFilter here, never against
                        // deleteRuleFilter.
                        if (ga != string.Empty)
                        {
                            DataRow[] rows;
                            // qyHdm picks the alternate expression rowFilter, but both choices still
                            // depend on ga being non-empty.
                            if (qyHdm)
                            {
                                rows = RuleConditionTable.Select(rowFilter);
                            }
                            else
                            {
                                rows = RuleConditionTable.Select(ga);
                            }
                            if ((rows != null) && (rows.Length == 1))
                            {
                                result = MetadataRuleValidationResult.Satisfied;
                            }
                            else
                            {
                                result = MetadataRuleValidationResult.NotSatisfied;
                            }
                        }
                    }
                }
                catch (Exception error)
                {
                    // Any exception from Clear, Add, AcceptChanges or Select lands here and
                    // overrides whatever result had been set before it.
                    result = MetadataRuleValidationResult.ErrorOccurred;
                    // The returned message is the b.y.ash() prefix followed by the exception text.
                    // The log entry passes ga as its last argument even when rowFilter or
                    // deleteRuleFilter was the expression that failed.
                    message = string.Concat(b.y.ash(), error.Message);
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.asj(), error.Message, ga);
                }
            }
            // Example: in the Ћ mode with _action Delete and a deleteRuleFilter that the row
            // meets, Select returns one row and the result is Satisfied. If the row does not meet
            // that filter, the result is NotSatisfied.
            return result;
        }

        /// <summary>
        /// Delete-only form of ValidateMetadataRule. Outside the _taskType == Ћ mode, or when deleteRuleFilter is empty, it returns
        /// ErrorOccurred.
        /// </summary>
        private MetadataRuleValidationResult ValidateDeleteRule(out string message)
        {
            // As in ValidateMetadataRule, the default ErrorOccurred covers a null table, a task
            // type other than Ћ and an empty deleteRuleFilter.
            MetadataRuleValidationResult result = MetadataRuleValidationResult.ErrorOccurred;
            message = "";
            if (RuleConditionTable != null)
            {
                try
                {
                    // Clear and then Add keep at most this one row in the table, so the count of 1
                    // below means this row matched.
                    RuleConditionTable.Rows.Clear();
                    if (_metadataRuleRow != null)
                    {
                        RuleConditionTable.Rows.Add(_metadataRuleRow);
                        _metadataRuleRow.AcceptChanges();
                    }

                    // Unlike ValidateMetadataRule, _action is not checked here, so the delete
                    // filter is applied whatever the row's action is.
                    if (_taskType == b.y.Ћ())
                    {
                        if (deleteRuleFilter != string.Empty)
                        {
                            // A filter that is invalid or names an unknown column throws and is
                            // reported as ErrorOccurred by the catch.
                            DataRow[] rows = RuleConditionTable.Select(deleteRuleFilter);
                            if ((rows != null) && (rows.Length == 1))
                            {
                                result = MetadataRuleValidationResult.Satisfied;
                            }
                            else
                            {
                                result = MetadataRuleValidationResult.NotSatisfied;
                            }
                        }
                    }
                }
                catch (Exception error)
                {
                    result = MetadataRuleValidationResult.ErrorOccurred;
                    message = string.Concat(b.y.ash(), error.Message);
                    // The log call uses b.y.asi() where ValidateMetadataRule uses b.y.asj(), and
                    // it passes ga rather than deleteRuleFilter as the last argument.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.asi(), error.Message, ga);
                }
            }
            return result;
        }

        /// <summary>
        /// The credentials and authentication mode are passed straight to the base constructor.
        /// Every field below then receives a starting value before the nh and nj calls at the end.
        /// </summary>
        public TaskRunnerCore(string UserName, string Password, ICredentials Credentials, SPAuthenticationMode AuthenticationMode) : base(UserName, Password, Credentials, AuthenticationMode)
        {
            ga = string.Empty;
            deleteRuleFilter = string.Empty;
            gb = string.Empty;
            gc = string.Empty;
            // dateRules, sLSmRZ and the two DataTables get new empty instances, so they start
            // non-null.
            dateRules = new List<DateRule>();
            gd = string.Empty;
            fieldsTable = new DataTable();
            F0Iah = new DataTable();
            GX4LWZ = string.Empty;
            IivfM = string.Empty;
            sLSmRZ = new List<string>();
            // gf is built from five b.y values in this fixed order.
            gf = new string[] { b.y.asa(), b.y.asb(), b.y.asc(), b.y.amj(), b.y.asd() };
            // gg compiles b.y.ase() once with IgnoreCase, so every later match on it ignores
            // letter case.
            gg = new Regex(b.y.ase(), RegexOptions.IgnoreCase);
            // gh holds three characters: a double quote, a forward slash and a space.
            gh = new char[] { '"', '/', ' ' };
            _destinationPath = string.Empty;
            gl = string.Empty;
            metadataFileStatus = string.Empty;
            DHnxq = "";
            verifySystemUserUpdate = "";
            _prepareInternalRuleError = "";
            _referenceColumnDisplayName = "";
            _referenceValue = "";
            _referenceColumnInternalName = "";
            actionColumnName = "";
            rowAction = "";
            attachmentColumn = "";
            rowAttachment = "";
            // _action starts as UpdateOrCreate. In the aec mode with MixedActionOption on, a row
            // whose action cell is empty keeps this value or whatever an earlier row set.
            _action = ItemActionOptions.UpdateOrCreate;
            // ha starts as None. Only delete rows assign it, and it is not reset between rows, so
            // one delete row's choice stays in ha for later rows.
            ha = FolderDeleteOption.None;
            // yHLRAZ and umLokZ both start true.
            yHLRAZ = true;
            B7msN = string.Empty;
            fileLocation = string.Empty;
            umLokZ = true;
            // Each local timestamp starts at the construction time, and each UTC counterpart
            // starts at DateTime.MinValue.
            createdDate = DateTime.Now;
            createdDateUtc = DateTime.MinValue;
            hp = DateTime.Now;
            hq = DateTime.MinValue;
            _folderTimeCreated = DateTime.Now;
            _folderTimeCreatedUtc = DateTime.MinValue;
            _folderTimeLastModified = DateTime.Now;
            _folderTimeLastModifiedUtc = DateTime.MinValue;
            itemCreatedDate = DateTime.Now;
            hu = DateTime.MinValue;
            hv = string.Empty;
            itemAuthor = string.Empty;
            hw = string.Empty;
            Rvpqe = string.Empty;
            hx = string.Empty;
            // hy, hz, ii and ij all start from the same b.y.acc() value.
            hy = b.y.acc();
            hz = b.y.acc();
            eKgRG = string.Empty;
            ia = string.Empty;
            ib = string.Empty;
            ic = string.Empty;
            y0wycZ = string.Empty;
            BVbw8 = string.Empty;
            id = string.Empty;
            t8jNQZ = string.Empty;
            ie = string.Empty;
            ig = string.Empty;
            ih = string.Empty;
            BP2AZ = string.Empty;
            PjDBl = string.Empty;
            listTemplateId = string.Empty;
            listBaseType = string.Empty;
            ii = b.y.acc();
            ij = b.y.acc();
            ik = string.Empty;
            modifiedByAccount = string.Empty;
            il = string.Empty;
            im = string.Empty;
            io = string.Empty;
            ip = string.Empty;
            MetadataValidationMessage = "";
            iq = "";
            approvalStatusError = "";
            RHTEP = "";
            ir = "";
            _createdByErrorDescription = "";
            _modifiedByErrorDescription = "";
            // iu starts at the Pending approval status.
            iu = DocKITListManagement12.SPContentApprovalStatusType.Pending;
            iv = "";
            // _eventSource receives a new ExportEventSource instance for this runner.
            _eventSource = new ExportEventSource();
            TBRI1Z = string.Empty;
            jh = string.Empty;
            _actionBaseUrl = "";
            _actionReferenceValue = "";
            // The flag starts true. UpdateProcess sets it false at the start of each processed row
            // and true again only after kw succeeds for that row.
            _canIncludeInOverallProgress = true;
            // nh and nj run only after every field default above has been assigned.
            nh();
            nj();
            // ProductStatisticsManager.CreateInstance is the last step of construction.
            ProductStatisticsManager.CreateInstance();
        }

        /// <summary>
        /// This override has an empty body, so nothing runs here before export.
        /// </summary>
        internal override void OnBeforeExport()
        {
        }

        /// <summary>
        /// This method resets tracking and always returns true, so the &amp;&amp; test in
        /// UpdateProcess never stops at this call.
        /// </summary>
        internal override bool PrepareUpdateProcess()
        {
            // Tracking entries are cleared before the first count is reported.
            ClearTrackEntries();
            // The count is reported once here and again after BeginUpdateProcess has set
            // _importSourceCount.
            TrackListItemProcessCount();
            return true;
        }

        /// <summary>
        /// This method loads the mapping settings and the source, then sets _importSourceCount and
        /// percentPerStep. It always returns true. Failures are only logged, so UpdateProcess goes
        /// on with whatever count was reached.
        /// </summary>
        internal override bool BeginUpdateProcess()
        {
            // hd is created with an empty string argument, and then it takes its metadata settings
            // and column mapping from _taskSettings.cy() and _taskSettings.cz().
            hd = Pelvera.DocKIT.Controls.MappingSettings.__n7c6805c69d6f2747d1d935f8("");
            hd.MetadataSettings = _taskSettings.cy();
            hd.ColumnMapping = _taskSettings.cz();
            try
            {
                // With an empty MetadataFile, neither la nor lb runs. metadataFileStatus is set to
                // b.y.arw() and n7MJd is called instead.
                if (_taskSettings.Lookup.MetadataFile != "")
                {
                    // metadataFileStatus is cleared before loading, so it stays empty on this path
                    // unless la or lb sets it.
                    metadataFileStatus = "";

                    // When the batch file also serves as the lookup file, lb sets _importSourceCount. In update
                    // modes _importSourceCount is read again below, so that value is replaced there.
                    if (_taskSettings.IsBatchFileUsedAsLookupFile)
                    {
                        // lb gives _importSourceCount through its out parameter, and in the aec
                        // mode that is the count the row loop uses.
                        lb(out _importSourceCount);
                    }
                    else
                    {
                        la();
                    }
                }
                else
                {
                    metadataFileStatus = b.y.arw();
                    n7MJd();
                }
            }
            catch (Exception error)
            {
                // This failure is logged with b.y.ary() and the second block uses b.y.arz(), so
                // the log shows which of the two loading steps failed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.arx(), b.y.ary(), error.Message);
            }
            try
            {
                // In the Ћ and aiq modes the count always comes from UpdateItems, which replaces
                // anything lb set. In the aec mode _importSourceCount keeps whatever value it had
                // before this block.
                if (_taskType == b.y.Ћ() || _taskType == b.y.aiq())
                {
                    string tmpMessage = string.Empty;
                    // GetTotalRowCount reports problems through tmpMessage. A result of -1 with
                    // empty text is not treated as an error here.
                    _importSourceCount = _taskSettings.UpdateItems.GetTotalRowCount(out tmpMessage);
                    // -1 with a message means the count failed. The exception is caught right
                    // below, and _importSourceCount stays -1, so the row loop does not run.
                    if (_importSourceCount == -1 && !string.IsNullOrEmpty(tmpMessage))
                    {
                        throw new Exception(tmpMessage);
                    }
                }
            }
            catch (Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.arx(), b.y.arz(), error.Message);
            }
            // Reporting again here makes the count reflect the value of _importSourceCount just
            // determined.
            TrackListItemProcessCount();
            W1Lgh();
            // ke starts at -1 and goes up by one for each row that kw completes. After the first
            // completed row it is 0, and after three it is 2.
            ke = -1;
            // _importSourceCount comes from the lookup or update file and is never checked for zero before this
            // division, so _importSourceCount = 0 makes 1.0 / _importSourceCount positive infinity and the step is Infinity rather
            // than an exception. Example: _importSourceCount = 400 gives 0.25 percent per row.
            percentPerStep = (1.0 / _importSourceCount) * 100.0;
            // true is returned even when both loading blocks failed.
            return true;
        }

        /// <summary>
        /// This is the main row loop. Each row goes through read, action choice, folder options,
        /// destination path, list open or reuse, target lookup and then kw. Any failing step writes
        /// a result or a log entry and continues to the next row.
        /// </summary>
        internal override void UpdateProcess()
        {
            // An empty value means no list is open. After a successful open it holds the list's
            // full URL, and it goes back to empty whenever an open or lookup fails, which forces a
            // reopen on the next row.
            string parentListItemFolderPath = string.Empty;
            string message = string.Empty;

            // BeginUpdateProcess runs only when PrepareUpdateProcess returns true, and both
            // methods shown here always return true.
            if (PrepareUpdateProcess() && BeginUpdateProcess())
            {
                // _importSourceCount is read on every pass. A count of -1 or 0 means no iteration
                // at all. With 3 rows, indices 0, 1 and 2 are each read as a page of size 1.
                for (int rowIndex = 0; rowIndex < _importSourceCount; rowIndex++)
                {
                    DataRow dr = null;

                    // The result fields are cleared at the top of each row so that values from the
                    // previous row do not reach this row's WriteItemResult.
                    _actionDestinationFileVersion = b.y.aiv();
                    ResultRemarks = "";
                    _actionStatus = "";
                    ResultNumber = 0;

                    try
                    {
                        if (_taskType == b.y.aec())
                        {
                            // In the aec mode a row is read only when the batch file doubles as
                            // the lookup file. Otherwise dr stays null, and the row is logged and
                            // skipped below.
                            if (_taskSettings.IsBatchFileUsedAsLookupFile)
                            {
                                _actionSource = _taskSettings.Lookup.MetadataFile;
                                // ReadPage(rowIndex, 1, false) loads exactly one row, so Rows[0]
                                // is the row at rowIndex.
                                _taskSettings.Lookup.ReadPage(rowIndex, 1, false);
                                dr = _taskSettings.Lookup.bam.Rows[0];
                            }
                        }
                        else if (_taskType == b.y.Ћ() || _taskType == b.y.aiq())
                        {
                            // _actionSource is set to the trimmed target library URL in these
                            // modes, whereas the aec mode uses the metadata file.
                            _actionSource = _taskSettings.DestinationSite.TargetLibraryUrl.Trim();
                            _taskSettings.UpdateItems.ReadPage(rowIndex, 1, false);
                            dr = _taskSettings.UpdateItems.bas.Rows[0];
                        }
                    }
                    catch (Exception error)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), error.Message);
                        // A read that throws is handled in the same way as a row that was not read
                        // at all.
                        dr = null;
                    }

                    // A null dr is logged with the row index and skipped, and no item result is
                    // written for it.
                    if (dr == null)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.aqg(), rowIndex.ToString());
                        continue;
                    }
                    // CanProceed being false stops the whole loop, not just this row.
                    if (!CanProceed)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.aqh(), rowIndex.ToString());
                        break;
                    }

                    // This is cleared before any work on the row is done, and it is set back to
                    // true only when kw returns true below.
                    _canIncludeInOverallProgress = false;
                    _sourceIndex = rowIndex;

                    // These two values are reset for every row, unlike rowAction and
                    // rowAttachment.
                    fileLocation = string.Empty;
                    B7msN = string.Empty;

                    if (_taskType == b.y.aec())
                    {
                        try
                        {
                            _referenceColumnDisplayName = _taskSettings.Metadata.ReferenceColumn;
                            actionColumnName = _taskSettings.Metadata.ActionColumn;
                            attachmentColumn = _taskSettings.Metadata.AttachmentColumn;
                            // IndexOf returns -1 when the column is absent, so the value then
                            // stays empty. A DBNull cell also gives an empty string.
                            if (dr.Table.Columns.IndexOf(b.y.Љ()) != -1)
                            {
                                B7msN = (DBNull.Value.Equals(dr[b.y.Љ()]) ? "" : dr[b.y.Љ()].ToString());
                            }
                            if (dr.Table.Columns.IndexOf(b.y.Ј()) != -1)
                            {
                                fileLocation = (DBNull.Value.Equals(dr[b.y.Ј()]) ? "" : dr[b.y.Ј()].ToString());
                            }

                            // With ReferenceOption on, _actionReferenceValue is cleared first.
                            // When the reference column is absent, it stays empty while
                            // _referenceValue keeps the previous row's value.
                            if (_taskSettings.Metadata.ReferenceOption)
                            {
                                _actionReferenceValue = string.Empty;
                                if (dr.Table.Columns.IndexOf(_referenceColumnDisplayName) != -1)
                                {
                                    _referenceValue = (DBNull.Value.Equals(dr[_referenceColumnDisplayName]) ? "" : dr[_referenceColumnDisplayName].ToString());
                                    _actionReferenceValue = _referenceValue;
                                }
                            }
                            else
                            {
                                // With ReferenceOption off, both values are emptied, which later
                                // sends delete rows to the default folder option.
                                _referenceValue = "";
                                _actionReferenceValue = "";
                            }

                            // rowAction and rowAttachment are not reset for each row. When the column is
                            // missing or the option is off, the value from the previous row
                            // carries over.
                            if (_taskSettings.Metadata.MixedActionOption && dr.Table.Columns.IndexOf(actionColumnName) != -1)
                            {
                                rowAction = (DBNull.Value.Equals(dr[actionColumnName]) ? "" : dr[actionColumnName].ToString());
                            }
                            if (_taskSettings.Metadata.AttachmentOption && dr.Table.Columns.IndexOf(attachmentColumn) != -1)
                            {
                                rowAttachment = (DBNull.Value.Equals(dr[attachmentColumn]) ? "" : dr[attachmentColumn].ToString());
                            }
                        }
                        catch (Exception error)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.aqi(), error.Message);
                        }

                        try
                        {
                            if (_taskSettings.Metadata.MixedActionOption)
                            {
                                // VersionSuppressRequired is cleared on every row, and only the
                                // aqt or aqu action sets it again below.
                                _taskSettings.FileOptions.VersionSuppressRequired = false;
                                // An empty action cell leaves _action unchanged, so the row runs with
                                // the previous row's action.
                                if (!string.IsNullOrEmpty(rowAction))
                                {
                                    // Each comparison uses string.Compare with ignoreCase true, so
                                    // the letter case of the action cell does not matter. Three
                                    // spellings lead to Update.
                                    if (string.Compare(rowAction, b.y.aqj(), true) == 0 || string.Compare(rowAction, b.y.aqk(), true) == 0 || string.Compare(rowAction, b.y.aql(), true) == 0)
                                    {
                                        _action = ItemActionOptions.Update;
                                    }
                                    else if (string.Compare(rowAction, b.y.aqm(), true) == 0 || string.Compare(rowAction, b.y.aqn(), true) == 0)
                                    {
                                        _action = ItemActionOptions.UpdateOrCreate;
                                    }
                                    else if (string.Compare(rowAction, b.y.aqo(), true) == 0 || string.Compare(rowAction, b.y.aqp(), true) == 0 || string.Compare(rowAction, b.y.aqq(), true) == 0)
                                    {
                                        _action = ItemActionOptions.CreateNew;
                                    }
                                    else if (string.Compare(rowAction, b.y.aqr(), true) == 0 || string.Compare(rowAction, b.y.aqs(), true) == 0)
                                    {
                                        _action = ItemActionOptions.OverwriteItem;
                                    }
                                    else if (string.Compare(rowAction, b.y.aqt(), true) == 0 || string.Compare(rowAction, b.y.aqu(), true) == 0)
                                    {
                                        // This branch is the only one that both sets Update and
                                        // turns version suppression on for the row.
                                        _action = ItemActionOptions.Update;
                                        _taskSettings.FileOptions.VersionSuppressRequired = true;
                                    }
                                    else if (string.Compare(rowAction, b.y.aqv(), true) == 0)
                                    {
                                        _action = ItemActionOptions.Delete;
                                    }
                                    else if (string.Compare(rowAction, b.y.aoj(), true) == 0)
                                    {
                                        _action = ItemActionOptions.DeleteAttachments;
                                    }
                                    else
                                    {
                                        // Any other non-empty text gives None, which differs from
                                        // an empty cell, where the previous action is kept.
                                        _action = ItemActionOptions.None;
                                    }
                                }
                            }
                            else
                            {
                                // Without mixed actions, each row gets the action configured in
                                // Metadata.ItemAction. OverwriteVersion becomes Update.
                                switch (_taskSettings.Metadata.ItemAction)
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
                                    case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.OverwriteVersion:
                                        _action = ItemActionOptions.Update;
                                        break;
                                    case Pelvera.DocKIT.AllList.Updating.Model.ItemActionOptions.Delete:
                                        _action = ItemActionOptions.Delete;
                                        break;
                                    // When the configured action is not mapped, the action falls
                                    // back to the base action type from GetActionType.
                                    default:
                                        // The unmapped value is logged first, and then
                                        // GetActionType decides between Update, Delete and None.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.aqw());
                                        switch (_taskSettings.GetActionType())
                                        {
                                            case BaseActionType.Update:
                                                _action = ItemActionOptions.Update;
                                                break;
                                            case BaseActionType.Delete:
                                                _action = ItemActionOptions.Delete;
                                                break;
                                            default:
                                                _action = ItemActionOptions.None;
                                                // None is logged a second time with b.y.aqx(), so
                                                // the log shows that no action could be derived for
                                                // the row.
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.aqx());
                                                break;
                                        }
                                        break;
                                }
                            }
                        }
                        catch (Exception error)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.aqy(), error.Message);
                        }
                    }
                    else if (_taskType == b.y.Ћ() || _taskType == b.y.aiq())
                    {
                        // The action cell b.y.aqz() is read directly, and a DBNull cell gives an
                        // empty string.
                        rowAction = (DBNull.Value.Equals(dr[b.y.aqz()]) ? "" : dr[b.y.aqz()].ToString());
                        // This test is an exact, case-sensitive == comparison, unlike the aec
                        // branch above. Any other value, including an empty one, gives UpdateAll.
                        if (rowAction == b.y.aqv())
                        {
                            // ZISES selects Delete when true and DeleteAll when false.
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
                        if (_taskType == b.y.Ћ())
                        {
                            // When the mode is not Ћ, the folder rule comes from _referenceValue, the value of
                            // the reference column. An unrecognised _referenceValue falls back to the same
                            // defaults used when it is empty.
                            if (_action == ItemActionOptions.Delete || _action == ItemActionOptions.DeleteAll)
                            {
                                // In the Ћ mode every delete action uses
                                // DeleteFolderItemsInstantly, whatever the reference value is.
                                ha = FolderDeleteOption.DeleteFolderItemsInstantly;
                            }
                        }
                        else
                        {
                            if (_action == ItemActionOptions.Delete || _action == ItemActionOptions.DeleteAll)
                            {
                                // The four == comparisons are case-sensitive, so a value that
                                // differs only in case takes the final else.
                                if (_referenceValue == b.y.ara())
                                {
                                    ha = FolderDeleteOption.DeleteFolderItemsInstantly;
                                }
                                else if (_referenceValue == b.y.aij())
                                {
                                    ha = FolderDeleteOption.DeleteTopLevelItemsOnly;
                                }
                                else if (_referenceValue == b.y.arb())
                                {
                                    ha = FolderDeleteOption.DeleteFolderItems;
                                }
                                else if (_referenceValue == b.y.arc())
                                {
                                    ha = FolderDeleteOption.DeleteItemButKeepFoldersIntact;
                                }
                                else
                                {
                                    ha = FolderDeleteOption.DeleteFolderItemsInstantly;
                                }
                            }
                            else
                            {
                                // For actions other than delete, the flags are written to the
                                // shared _taskSettings.FolderOptions and stay in effect for later
                                // rows until another row overwrites them.
                                if (_referenceValue == b.y.ara())
                                {
                                    _taskSettings.FolderOptions.ProcessAllFolders = true;
                                    _taskSettings.FolderOptions.ProcessFolderItems = true;
                                    _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = false;
                                    _taskSettings.FolderOptions.ProcessTopLevelOnly = false;
                                }
                                else if (_referenceValue == b.y.aij())
                                {
                                    // The aij value limits processing to the top level. Both
                                    // top-level flags are set and both all-folder flags are
                                    // cleared.
                                    _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = true;
                                    _taskSettings.FolderOptions.ProcessTopLevelOnly = true;
                                    _taskSettings.FolderOptions.ProcessAllFolders = false;
                                    _taskSettings.FolderOptions.ProcessFolderItems = false;
                                }
                                else if (_referenceValue == b.y.arb())
                                {
                                    // The arb value processes all folders but not the folder
                                    // items.
                                    _taskSettings.FolderOptions.ProcessAllFolders = true;
                                    _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = false;
                                    _taskSettings.FolderOptions.ProcessTopLevelOnly = false;
                                    _taskSettings.FolderOptions.ProcessFolderItems = false;
                                }
                                else if (_referenceValue == b.y.arc())
                                {
                                    // The arc value processes folder items without processing all
                                    // folders.
                                    _taskSettings.FolderOptions.ProcessFolderItems = true;
                                    _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = false;
                                    _taskSettings.FolderOptions.ProcessTopLevelOnly = false;
                                    _taskSettings.FolderOptions.ProcessAllFolders = false;
                                }
                                else
                                {
                                    // Any other value, including an empty one, gets the same four
                                    // flags as the ara value.
                                    _taskSettings.FolderOptions.ProcessAllFolders = true;
                                    _taskSettings.FolderOptions.ProcessFolderItems = true;
                                    _taskSettings.FolderOptions.ProcessTopLevelFolderOnly = false;
                                    _taskSettings.FolderOptions.ProcessTopLevelOnly = false;
                                }
                            }
                        }
                    }
                    catch (Exception error)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.ard(), error.Message);
                    }

                    try
                    {
                        // The destination path comes from the b.y.abu() column, and a DBNull cell
                        // becomes an empty string.
                        _destinationPath = (DBNull.Value.Equals(dr[b.y.abu()]) ? "" : dr[b.y.abu()].ToString());
                        // _destinationPath is normalised by UnescapeDataString before it serves as the path key for this row.
                        _destinationPath = UnescapeDataString(_destinationPath);
                        _actionBaseUrl = _destinationPath;
                        _actionDestination = _destinationPath;
                        // The UI is updated before the empty test, so even a row that is skipped
                        // shows its path.
                        UpdateImportProcessUI();

                        if (DBNull.Value.Equals(_destinationPath) || string.IsNullOrEmpty(_destinationPath))
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.are(), rowIndex.ToString());
                            // An empty path is only logged. No item result is written and
                            // _fileErrors does not change.
                            continue;
                        }
                    }
                    catch (Exception error)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.arf(), error.Message);
                        // If reading the path column throws, the row is skipped with only a log
                        // entry.
                        continue;
                    }

                    // _actionName is set here, after the path checks, so rows skipped above keep
                    // the previous row's name.
                    _actionName = b.y.arh();

                    _actionDestination = _destinationPath;
                    _actionBaseUrl = _destinationPath;
                    // && binds tighter than ||, so the list is reopened when no list is open yet,
                    // or when _destinationPath differs from the cached path and is not like that path plus the
                    // ari suffix. Rows under the same parent path reuse the open list _destinationList.
                    if (parentListItemFolderPath == string.Empty || string.Compare(parentListItemFolderPath, _destinationPath, true, CultureInfo.InvariantCulture) != 0
                        && !StringFormat.IsLike(_destinationPath.ToLower(), parentListItemFolderPath.ToLower() + b.y.ari()))
                    {
                        // message is cleared so that GetList can fill it through ref for this open
                        // attempt alone.
                        message = string.Empty;
                        try
                        {
                            // The previous list is handed to UpdateListFieldDefinitions together with _listCache and _destinationCredentials before
                            // it is disposed, so it is still usable during that call and only
                            // released after it.
                            if (_destinationList != null)
                            {
                                UpdateListFieldDefinitions(_listCache, _destinationCredentials);
                                _destinationList.Dispose();
                                _destinationList = null;
                            }

                            // The busy indicator is turned off at the end of this block only when
                            // the block finishes. The failure paths inside it continue to the next
                            // row first.
                            TaskRunnerEventSource.ShowServerBusy(true);
                            UpdateImportProcessUI();

                            // A new WebConnection is created for every reopen, built from the
                            // destination credentials, GetRequestParity(), the authentication and
                            // the site provider.
                            _destinationRequestManager = new RemoteConnection.WebConnection(_destinationCredentials, GetRequestParity(), _authentication, _taskSettings.DestinationSite.Provider, null);
                            _destinationRequestManager.UseClientObjectModel(_taskSettings.DestinationSite.UseCsomApi);
                            // GetList reports failure text through message, which becomes the
                            // row's remarks when the list cannot be used.
                            _destinationList = GetList(_destinationPath, _destinationRequestManager, ref message);
                            // A result of 1 from this call is treated here as unusable. PerformDefaultReferenceFieldAssociation
                            // picks a different field name when it is 1, so the same value changes
                            // how the field is looked up.
                            if (_destinationList != null && _destinationList.__n44743630dc4ac83e8f128480() != 1)
                            {
                                if (_taskType == b.y.Ћ())
                                {
                                    GatherDestinationListInformation(_destinationList);
                                    PrepareCustomMetadataRuleTableStructure();
                                    PerformDefaultReferenceFieldAssociation();
                                }
                                else
                                {
                                    // _prepareInternalRuleError is cleared first so CheckMetadataRules can set it. If it stays empty,
                                    // PrepareCustomMetadataRuleTableStructure runs as the fallback.
                                    _prepareInternalRuleError = "";
                                    GatherDestinationListInformation(_destinationList);
                                    CheckMetadataRules();
                                    if (string.IsNullOrEmpty(_prepareInternalRuleError))
                                    {
                                        PrepareCustomMetadataRuleTableStructure();
                                    }
                                    PerformDefaultReferenceFieldAssociation();

                                    // CreateNew needs no reference field, so the lookup by _referenceColumnDisplayName is
                                    // skipped. _referenceField is also kept when it already matches _referenceColumnDisplayName, to
                                    // avoid walking the field collection again.
                                    if (_action != ItemActionOptions.CreateNew)
                                    {
                                        // A field lookup happens only when no field is held yet,
                                        // or when the held field's display name differs from
                                        // _referenceColumnDisplayName, compared without case under
                                        // the invariant culture.
                                        if (_referenceField == null || string.Compare(_referenceColumnDisplayName, _referenceField.GetDisplayName(), true, CultureInfo.InvariantCulture) != 0)
                                        {
                                            // In this case the reference option is switched off on
                                            // the shared settings object _taskSettings, so every later row in
                                            // the batch runs without it.
                                            if (_referenceField != null && _referenceField.GetInternalName() == b.y.adw() && string.Compare(_referenceColumnDisplayName, b.y.aae(), true, CultureInfo.InvariantCulture) == 0)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.arj());
                                                _taskSettings.Metadata.ReferenceOption = false;
                                            }
                                            else
                                            {
                                                // GetReferenceField returns null when nothing
                                                // matches, and that null leads to the -700 result
                                                // below.
                                                _referenceField = GetReferenceField(_referenceColumnDisplayName);
                                            }
                                        }
                                    }
                                }

                                // When the lookup failed or was skipped, _referenceField can still
                                // be null, and then the row gets the -700 result.
                                if (_referenceField != null)
                                {
                                    // _referenceColumnDisplayName and _referenceColumnInternalName are taken from the field that was found, so later
                                    // rows compare against its real name and not the spelling from
                                    // the file.
                                    _referenceColumnDisplayName = _referenceField.GetDisplayName();
                                    _referenceColumnInternalName = _referenceField.GetInternalName();
                                    // ProcessOptionCXBXTV runs only when the field's check returns
                                    // true, and it receives _taskRunUpdationPath.
                                    if (_referenceField.__ncf41e033f3c781e2bc94b62d())
                                    {
                                        _referenceField.ProcessOptionCXBXTV(_taskRunUpdationPath);
                                    }
                                }
                                else
                                {
                                    // -700 with status b.y.ark() marks a row whose list opened but
                                    // whose reference field was not found. The error count goes up
                                    // and the next row is tried.
                                    ResultNumber = -700;
                                    ResultRemarks = "";
                                    _actionStatus = b.y.ark();
                                    _fileErrors++;
                                    WriteItemResult();
                                    TrackListItemProcessCount();
                                    continue;
                                }

                                // CacheList runs only after a reference field has been resolved
                                // for the newly opened list.
                                CacheList();

                                // The cache key is the list's full URL, not _destinationPath.
                                // Later rows are compared against that URL in the reopen test
                                // above.
                                parentListItemFolderPath = _destinationList.GetFullUrl();
                                _actionBaseUrl = _destinationList.GetFullUrl();
                                UpdateExportLibrarySettings(_destinationList);
                                _actionDestination = _destinationPath;
                                // The result fields are cleared again because the open and setup
                                // steps above may have written to them.
                                _actionDestinationFileVersion = b.y.aiv();
                                ResultRemarks = "";
                                _actionStatus = "";
                                ResultNumber = 0;
                                // Library settings are updated from the new list and then
                                // serialized, in that order.
                                SerializeLibrarySettings();

                                // Tracking entries are cleared after each successful reopen.
                                ClearTrackEntries();
                            }
                            else
                            {
                                // When GetList gave no text, the fallback b.y.arl() becomes the
                                // remark.
                                string localMessage = string.IsNullOrEmpty(message) ? b.y.arl() : message;
                                // Clearing the cache key makes the next row try to open a list
                                // again.
                                parentListItemFolderPath = string.Empty;
                                ResultNumber = -700;
                                ResultRemarks = localMessage;
                                _actionStatus = b.y.arm();
                                _fileErrors++;
                                TrackListItemProcessCount();
                                WriteItemResult();
                                continue;
                            }
                        }
                        catch (Exception error)
                        {
                            // Any exception during the open is logged and also written as a -700
                            // row result with the exception text as the remark.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.arn(), error.Message);
                            parentListItemFolderPath = string.Empty;
                            ResultNumber = -700;
                            ResultRemarks = error.Message;
                            _actionStatus = b.y.arm();
                            _fileErrors++;
                            TrackListItemProcessCount();
                            WriteItemResult();
                            continue;
                        }
                        TaskRunnerEventSource.ShowServerBusy(false);
                    }

                    // ku locates the target for _destinationPath within the open list _destinationList and sets js to its
                    // object type.
                    jr = ku(_destinationPath, dr, ref js);

                    // No target was found. Only the aiq mode may go on to create it, and only for
                    // the actions listed below or when bax is set.
                    if (jr == null)
                    {
                        if (_taskType == b.y.Ћ())
                        {
                            // The Ћ mode never creates targets. It writes -700 with the b.y.aro()
                            // remark and clears the cache key.
                            parentListItemFolderPath = string.Empty;
                            ResultNumber = -700;
                            ResultRemarks = b.y.aro();
                            _actionStatus = b.y.arp();
                            _fileErrors++;
                            WriteItemResult();
                            continue;
                        }
                        else if (_action == ItemActionOptions.CreateNew || _action == ItemActionOptions.UpdateOrCreate || _action == ItemActionOptions.OverwriteItem || bax)
                        {
                            string tmpFileDirectory = string.Empty;
                            // When the directory value equals the separator µ, the directory part
                            // is taken by cutting off the root prefix from _destinationPath. Otherwise it is
                            // built from the list's own base plus the rest of _destinationPath after the cached
                            // folder path.
                            if (string.Equals(_destinationList.GetServerRelativePath(), b.y.µ(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Example: if GetObjectUrl() is 20 characters long, Substring(20)
                                // keeps everything in _destinationPath after those 20 characters.
                                tmpFileDirectory = _destinationPath.Substring(_destinationList.GetWeb().GetObjectUrl().Length);
                            }
                            else
                            {
                                _destinationList.GetFullUrl();
                                // The list's root folder is prefixed to the part of
                                // _destinationPath that follows the list's full URL.
                                tmpFileDirectory = _destinationList.GetRootFolder() + _destinationPath.Substring(_destinationList.GetFullUrl().Length);
                            }
                            if (tmpFileDirectory.EndsWith(b.y.µ()))
                            {
                                // Cutting at LastIndexOf removes one trailing µ separator, so the
                                // folder path does not end with it.
                                tmpFileDirectory = tmpFileDirectory.Substring(0, tmpFileDirectory.LastIndexOf(b.y.µ()));
                            }

                            RemoteSiteModel.LibraryFolder newList = _destinationList.Ifpm9(tmpFileDirectory);
                            // When the folder does not exist and CreateUnavailableFolders is off,
                            // jr stays null. The aiq mode then still calls kw with that null jr.
                            if (!newList.ObjectExists() && _taskSettings.FolderOptions.CreateUnavailableFolders)
                            {
                                // ky receives newList by ref. If it returns false, the row is
                                // given -2 and newList is disposed.
                                if (!ky(ref newList))
                                {
                                    // -2 results are not added to _fileErrors, unlike the -700
                                    // cases.
                                    ResultNumber = -2;
                                    ResultRemarks = b.y.arq();
                                    _actionStatus = b.y.aqa();
                                    WriteItemResult();
                                    newList.Dispose();
                                    newList = null;
                                    continue;
                                }
                                // The created folder is stored in ge and cachedTargetObjectType as
                                // well as in jr and js, all with RemoteObjectType.List.
                                ge = newList;
                                cachedTargetObjectType = RemoteObjectType.List;
                                jr = newList;
                                js = RemoteObjectType.List;
                            }
                        }
                    }

                    // In the aec mode a target that is still absent is reported as -2 with the
                    // b.y.arr() status and is not passed to kw.
                    if (_taskType == b.y.aec() && jr == null)
                    {
                        ResultNumber = -2;
                        ResultRemarks = b.y.aro();
                        _actionStatus = b.y.arr();
                        WriteItemResult();
                        continue;
                    }

                    // When kw returns false, no status or progress update is made here, and the
                    // loop goes to the next row.
                    if (kw(jr, js))
                    {
                        try
                        {
                            // UpdateResult.None with failedCount above zero is reported with the same
                            // status text as CouldntContinue.
                            if (updateResult == UpdateResult.Complete || updateResult == UpdateResult.None)
                            {
                                // With None, the count of failed items decides between the
                                // b.y.bcb() status and the normal completion status b.y.ars().
                                if (failedCount > 0 && updateResult == UpdateResult.None)
                                {
                                    _actionStatus = b.y.bcb();
                                }
                                else
                                {
                                    _actionStatus = b.y.ars();
                                }
                            }
                            else if (updateResult == UpdateResult.CouldntContinue)
                            {
                                _actionStatus = b.y.bcb();
                            }
                            else if (updateResult == UpdateResult.InCompleteByEvalLimit)
                            {
                                // The two incomplete results each get their own status text, and
                                // both also end the loop below.
                                _actionStatus = b.y.art();
                            }
                            else if (updateResult == UpdateResult.InCompleteByCancellation)
                            {
                                _actionStatus = b.y.aru();
                            }

                            // Only a row that reaches this point counts toward overall progress
                            // and gets a full step percent.
                            _canIncludeInOverallProgress = true;
                            currentStepPercent = 100;
                            // Example: after ke was reset to -1, the first completed row makes it
                            // 0 and the second makes it 1.
                            ke = (ke + 1);
                            UpdateImportProcessUI();
                            TrackListItemProcessCount();
                            // An evaluation limit or a cancellation ends the whole run after this
                            // row is reported, and the remaining rows are not read.
                            if (updateResult == UpdateResult.InCompleteByEvalLimit || updateResult == UpdateResult.InCompleteByCancellation)
                            {
                                break;
                            }
                        }
                        catch (Exception error)
                        {
                            // A failure while reporting status is only logged, and the row has
                            // already gone through kw by then.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqf(), b.y.arv(), error.Message);
                        }
                    }
                }
            }

            // EndUpdateProcess runs even when initialisation fails and no row is processed.
            EndUpdateProcess();
        }

        /// <summary>
        /// Picks the field to match on. A result of 1 from the list call selects the adw field.
        /// Otherwise К is tried first, then aqd. _referenceField is null when nothing is found or the lookup
        /// throws.
        /// </summary>
        private void PerformDefaultReferenceFieldAssociation()
        {
            // Any exception from the field lookups is logged, and _referenceField keeps the value
            // it had at that moment, which can be null.
            try
            {
                // The field is cleared first so that a failed lookup never leaves the previous
                // list's field in place.
                _referenceField = null;
                // This uses the same list value as the usability test in UpdateProcess, but here 1
                // selects the adw field name.
                if (_destinationList.__n44743630dc4ac83e8f128480() == 1)
                {
                    _referenceField = _destinationList.GetListFields().GetByInternalNameOrTitle(b.y.adw());
                }
                else
                {
                    // К is looked up by internal name or title first, and aqd is tried only when К
                    // gives null.
                    _referenceField = _destinationList.GetListFields().GetByInternalNameOrTitle(b.y.К());
                    if (_referenceField == null)
                    {
                        _referenceField = _destinationList.GetListFields().GetByInternalNameOrTitle(b.y.aqd());
                    }
                }
            }
            catch (Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.aqe(), error.Message);
            }
        }

        /// <summary>
        /// This method walks every field of _destinationList and returns the first field whose
        /// display name matches fieldName without regard to case. It returns null when no list is
        /// open, when nothing matches, or when the walk throws.
        /// </summary>
        private RemoteSiteModel.RemoteListField GetReferenceField(string fieldName)
        {
            RemoteSiteModel.RemoteListField foundField = null;
            try
            {
                if (_destinationList != null)
                {
                    foreach (RemoteSiteModel.RemoteListField field in _destinationList.GetListFields())
                    {
                        try
                        {
                            // The first comparison uses the trimmed fieldName. The second replaces
                            // b.y.Ќ() with b.y.Ў() in the display name and compares that with
                            // fieldName untrimmed, so padding on fieldName only matters for the
                            // first test.
                            if (string.Compare(field.GetDisplayName(), fieldName.Trim(), true, CultureInfo.InvariantCulture) == 0 || string.Compare(field.GetDisplayName().Replace(b.y.Ќ(), b.y.Ў()), fieldName, true, CultureInfo.InvariantCulture) == 0)
                            {
                                foundField = field;
                                // Stopping at the first match means that when two fields share a
                                // display name, the one enumerated first wins.
                                break;
                            }
                        }
                        catch (Exception error)
                        {
                            // A field whose name cannot be read is logged and skipped, and the
                            // walk goes on to the next field.
                            foundField = null;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.asf(), b.y.asg(), error.Message);
                        }
                    }
                }
            }
            catch (Exception error)
            {
                // An exception from getting or enumerating the field collection discards any
                // partial result and returns null.
                foundField = null;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.asf(), error.Message);
            }
            return foundField;
        }
    }
}
