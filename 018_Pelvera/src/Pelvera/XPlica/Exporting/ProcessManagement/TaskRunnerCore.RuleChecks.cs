using System;
using System.Globalization;
using System.IO;
using System.Net;

using Pelvera.Common;
using Pelvera.Common.DataProvider;
using Pelvera.Common.Web;
using Pelvera.Office.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using System.Data;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ICacheConsumer
    {
        #region "Methods to do calculations with date or to derive date"
        /// <summary>
        /// Turns a DateRangeEnum into a from and to date using today's date, with weeks starting on
        /// Sunday. Ranges not handled here, and any part left unset, return DateTime.MinValue.
        /// ChangedOnToday and ChangedOnYesterday set only the to date.
        /// </summary>
        private void IdentifyDateRange(DateRangeEnum DateRange, out DateTime dtFromDate, out DateTime dtToDate)
        {
            DayOfWeek currentDay;
            DateTime fromDate = DateTime.MinValue;
            DateTime toDate = DateTime.MinValue;

            if (DateRange == DateRangeEnum.ChangedThisWeek)
            {
                DateTime d = DateTime.Today;
                toDate = d.Date;
                currentDay = toDate.DayOfWeek;
                try
                {
                    switch (currentDay)
                    {
                        // The offset equals the day-of-week number, so on a Wednesday the 10th,
                        // fromDate is Sunday the 7th and toDate is the 10th.
                        case DayOfWeek.Sunday: fromDate = toDate; break;
                        case DayOfWeek.Monday: fromDate = toDate.AddDays(-1); break;
                        case DayOfWeek.Tuesday: fromDate = toDate.AddDays(-2); break;
                        case DayOfWeek.Wednesday: fromDate = toDate.AddDays(-3); break;
                        case DayOfWeek.Thursday: fromDate = toDate.AddDays(-4); break;
                        case DayOfWeek.Friday: fromDate = toDate.AddDays(-5); break;
                        case DayOfWeek.Saturday: fromDate = toDate.AddDays(-6); break;
                        default:
                            ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "IdentifyDateRange", "Invalid day of the week.");
                            break;
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "IdentifyDateRange", ex.Message);
                }
            }
            else if (DateRange == DateRangeEnum.WithinThisMonth)
            {
                try
                {
                    toDate = DateTime.Today.Date;
                    // The first day of the current month. On the 17th, 16 days are subtracted,
                    // which gives the 1st.
                    fromDate = toDate.AddDays(-(toDate.Day - 1));
                }
                catch (Exception ex)
                {
                    ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "IdentifyDateRange", ex.Message);
                }
            }
            else if (DateRange == DateRangeEnum.WithinLastWeek)
            {
                DateTime d = DateTime.Today;
                DateTime toDateTemp = d.Date;
                currentDay = toDateTemp.DayOfWeek;
                try
                {
                    switch (currentDay)
                    {
                        // toDate becomes the Saturday before the current week and fromDate the
                        // Sunday six days before it. On Wednesday the 10th this gives Sunday the
                        // 31st of the previous month through Saturday the 6th.
                        case DayOfWeek.Sunday: toDate = toDateTemp.AddDays(-1); break;
                        case DayOfWeek.Monday: toDate = toDateTemp.AddDays(-2); break;
                        case DayOfWeek.Tuesday: toDate = toDateTemp.AddDays(-3); break;
                        case DayOfWeek.Wednesday: toDate = toDateTemp.AddDays(-4); break;
                        case DayOfWeek.Thursday: toDate = toDateTemp.AddDays(-5); break;
                        case DayOfWeek.Friday: toDate = toDateTemp.AddDays(-6); break;
                        case DayOfWeek.Saturday: toDate = toDateTemp.AddDays(-7); break;
                    }
                    fromDate = toDate.AddDays(-6);
                }
                catch (Exception ex)
                {
                    ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "IdentifyDateRange", ex.Message);
                }
            }
            else if (DateRange == DateRangeEnum.WithinLastMonth)
            {
                try
                {
                    DateTime toDateTemp = DateTime.Today.Date;
                    // Subtracting today's day number lands on the last day of the previous month.
                    // On 15 March it gives the end of February, and the next line then gives 1
                    // February.
                    toDate = toDateTemp.AddDays(-toDateTemp.Day);
                    fromDate = toDate.AddDays(-(toDate.Day - 1));
                }
                catch (Exception ex)
                {
                    ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "IdentifyDateRange", ex.Message);
                }
            }
            else if (DateRange == DateRangeEnum.ChangedOnToday)
            {
                try
                {
                    toDate = DateTime.Today.Date;
                }
                catch (Exception ex)
                {
                    ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "IdentifyDateRange", ex.Message);
                }
            }
            else if (DateRange == DateRangeEnum.ChangedOnYesterday)
            {
                try
                {
                    toDate = DateTime.Today.Date.AddDays(-1);
                }
                catch (Exception ex)
                {
                    ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "IdentifyDateRange", ex.Message);
                }
            }
            else if (DateRange == DateRangeEnum.LastOneWeek)
            {
                try
                {
                    toDate = DateTime.Today.Date;
                    // Seven days counting today. On the 10th the range is the 4th to the 10th.
                    fromDate = toDate.AddDays(-6);
                }
                catch (Exception ex)
                {
                    ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "IdentifyDateRange", ex.Message);
                }
            }
            else if (DateRange == DateRangeEnum.LastTwoWeek)
            {
                try
                {
                    toDate = DateTime.Today.Date;
                    // Fourteen days counting today.
                    fromDate = toDate.AddDays(-13);
                }
                catch (Exception ex)
                {
                    ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "IdentifyDateRange", ex.Message);
                }
            }

            dtFromDate = fromDate;
            dtToDate = toDate;
        }
        #endregion

        #region Method - "For Validation Metadata Rules"
        /// <summary>
        /// Rebuilds CurrentRowTable so it holds only the current source row, then runs a
        /// DataTable.Select filter on it. The rule counts as satisfied only when exactly one row
        /// matches. An empty expression, or no CurrentRowTable, returns ErrorOccurred with an empty
        /// reason, which the callers treat as not exportable.
        /// </summary>
        private MetadataRuleValidationResult ValidateMetadataRules(out string ruleFailureReason, string ruleExpression, string ruleKeyIndicator)
        {
            MetadataRuleValidationResult result = MetadataRuleValidationResult.ErrorOccurred;
            ruleFailureReason = "";

            if (CurrentRowTable != null)
            {
                try
                {
                    CurrentRowTable.Rows.Clear();

                    if (currentRowTableSource != null)
                    {
                        // Rows.Add fails when the row already belongs to a table, and that ends in
                        // ErrorOccurred through the catch.
                        CurrentRowTable.Rows.Add(currentRowTableSource);
                        currentRowTableSource.AcceptChanges();
                    }

                    if (ruleExpression != string.Empty)
                    {
                        DataRow[] rows = null;

                        // For regex rules the key indicator is passed to Select in place of the
                        // rule expression. The list path passes null for it.
                        if (_isRegexExpression)
                        {
                            rows = CurrentRowTable.Select(ruleKeyIndicator);
                        }
                        else
                        {
                            rows = CurrentRowTable.Select(ruleExpression);
                        }

                        if (rows != null && rows.Length == 1)
                        {
                            result = MetadataRuleValidationResult.Satisfied;
                        }
                        else
                        {
                            result = MetadataRuleValidationResult.NotSatisfied;
                        }
                    }
                }
                catch (Exception ex)
                {
                    result = MetadataRuleValidationResult.ErrorOccurred;

                    ruleFailureReason = Constant.CONST_EXCEPTION_MSG_TASK_1_ERROR + ex.Message;
                    // The list rule expression is logged here whichever expression was being
                    // evaluated.
                    ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "ValidateMetadataRules", ex.Message, listRuleExpression);
                }
            }

            return result;

        }
        #endregion 

        /// <summary>
        /// The list is exported only when its rule result matches the setting. Satisfied exports
        /// when MigrateIfRuleSatisfied is on, and NotSatisfied exports when it is off.
        /// ErrorOccurred never exports. With rules off, or no list rules, it always exports.
        /// </summary>
        public bool PrepareListExport(Pelvera.XPlica.Exporting.SPObjectModelWrapper.SPList list)
        {
            bool prepareListExportSuccess = false;
            initSPListFolderItem(list);
            try
            {
                if (_TaskDefinition.ListRuleSettings.ApplyMigrationCondition && _TaskDefinition.ListMetadataRules.Count > 0)
                {
                    InitializeRuleRow();
                    
                    // List rules are checked against the current time for both dates and a size of
                    // 1.0, not against the list's own dates.
                    SetMetaDataParameter(DateTime.Now, DateTime.Now, 1.0,
                      list.GetDefaultViewUrl(), list.GetRootFolder().GetServerRelativeUrl(),
                      absoluteUrl, parentListTitle, contentTypesCol,
                      list.GetRootFolder().GetName(), list.GetRootFolder().GetName(), usersCol,
                      timeZoneNameValue, false, createdFormatedDate, createdByName, modifiedByName, initCreatedByValue,
                      modifiedFormatedDate,countValue);

                    string failureReason = string.Empty;
                    MetadataRuleValidationResult ruleValidationResult = ValidateMetadataRules(out failureReason, listRuleExpression, null);
                    if (ruleValidationResult == MetadataRuleValidationResult.Satisfied && _TaskDefinition.ListRuleSettings.MigrateIfRuleSatisfied)
                    {
                        prepareListExportSuccess = true;
                    }
                    else if (ruleValidationResult == MetadataRuleValidationResult.NotSatisfied && !_TaskDefinition.ListRuleSettings.MigrateIfRuleSatisfied)
                    {
                        prepareListExportSuccess = true;
                    }
                }
                else
                {
                    prepareListExportSuccess = true; // since no migrated rules to apply
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "PrepareListExport", ex.Message);
            }
            finally
            {
                // This only clears the local parameter and does not affect the caller's reference.
                if (list != null)
                    list = null;
            }
            return prepareListExportSuccess;
        }

        public bool PrepareFolderExport(Pelvera.XPlica.Exporting.SPObjectModelWrapper.SPFolder folder, string destinationPath, bool isListRootFolder, double processIndex)
        {
            bool prepareFolderExportSuccess = false;

            initFileAndFolderBasicParameters(folder, false);
            try
            {
                // A non-empty stopExport blocks every folder, file and item export and returns
                // false. InitializeConnectedWebs clears it when rules are on.
                if (string.IsNullOrEmpty(stopExport))
                {
                    // The root folder of a list always exports, whatever the folder rules say.
                    if (!isListRootFolder)
                    {
                        if (_TaskDefinition.FolderRuleSettings.ApplyMigrationCondition && _TaskDefinition.FolderMetadataRules.Count > 0 && !skipFolderRules)
                        {
                            InitializeRuleRow(folder);

                            string failureReason = string.Empty;
                            ChangeSystemValue(depth);
                            SetMetaDataParameter(CreatedDate, ModifiedDate, 0.0, ViewUrl, ServerRelativeUrlCol, absoluteUrl, parentListTitle, folderContentTypesCol, folderNameCol, listTitleCol, usersCol,
                                timeZoneNameValue, true, createdFormatedDate, createdByName, modifiedByName, initCreatedByValue, modifiedFormatedDate, countValue);
                            // The rule row is filled after the metadata parameters are set, and
                            // ValidateMetadataRules then copies currentRowTableSource into the
                            // rule table.
                            FillRuleRow(folder);
                            MetadataRuleValidationResult ruleValidationResult = ValidateMetadataRules(out failureReason, folderRuleExpression, folderRuleKeyIndicator);
                            if (ruleValidationResult == MetadataRuleValidationResult.Satisfied && _TaskDefinition.FolderRuleSettings.MigrateIfRuleSatisfied)
                            {
                                prepareFolderExportSuccess = true;
                            }
                            else if (ruleValidationResult == MetadataRuleValidationResult.NotSatisfied && !_TaskDefinition.FolderRuleSettings.MigrateIfRuleSatisfied)
                            {
                                prepareFolderExportSuccess = true;
                            }
                        }
                        else
                        {
                            prepareFolderExportSuccess = true;
                        }
                    }
                    else
                    {
                        prepareFolderExportSuccess = true;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "PrepareFolderExport", ex.Message);
            }
            finally
            {
                // Cleared so the next object never validates against this folder's row.
                currentRowTableSource = null;
            }
            return prepareFolderExportSuccess;
        }

        /// <summary>
        /// Files are checked against the item rules and settings, not separate file rules, and they
        /// use the same keep-or-skip decision as folders.
        /// </summary>
        public bool PrepareFileExport(Pelvera.XPlica.Exporting.SPObjectModelWrapper.SPFile file, double processIndex)
        {
            bool prepareFileExportSuccess = false;

            initItemBasicParameters(file);

            try
            {
                if (string.IsNullOrEmpty(stopExport))
                {
                    if (_TaskDefinition.ItemRuleSettings.ApplyMigrationCondition && _TaskDefinition.ItemMetadataRules.Count > 0 && !skipItemRules)
                    {
                        InitializeRuleRow(file);
                        ChangeSystemValue(depth);
                        SetMetaDataParameter(createdDate, modifiedDate, fileSize, viewUrl, siteRelativeUrl, absoluteUrl, parentListTitle, contentTypesCol,
                            folderName, listTitle, usersCol, timeZoneNameValue, false, createdFormatedDate, createdByName, modifiedByName, initCreatedByValue, modifiedFormatedDate,countValue);
                        string failureReason = string.Empty;
                        FillRuleRow(file);
                        
                        MetadataRuleValidationResult ruleValidationResult = ValidateMetadataRules(out failureReason, itemRuleExpression, itemRuleKeyIndicator);
                        if (ruleValidationResult == MetadataRuleValidationResult.Satisfied && _TaskDefinition.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            prepareFileExportSuccess = true;
                        }
                        else if (ruleValidationResult == MetadataRuleValidationResult.NotSatisfied && !_TaskDefinition.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            prepareFileExportSuccess = true;
                        }
                    }
                    else
                    {
                        prepareFileExportSuccess = true;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "PrepareFileExport", ex.Message);
            }
            finally
            {
                currentRowTableSource = null;
            }
            return prepareFileExportSuccess;
        }

        /// <summary>
        /// Follows the same order and decision as PrepareFileExport, but for list items.
        /// </summary>
        public bool PrepareListItemExport(Pelvera.XPlica.Exporting.SPObjectModelWrapper.SPListItem item, double processIndex)
        {
            bool prepareItemExportSuccess = false;

            initListItemBasicParameters(item);

            try
            {
                if (string.IsNullOrEmpty(stopExport))
                {
                    if (_TaskDefinition.ItemRuleSettings.ApplyMigrationCondition && _TaskDefinition.ItemMetadataRules.Count > 0 && !skipItemRules)
                    {
                        InitializeRuleRow(item);

                        ChangeSystemValue(depth);
                        SetMetaDataParameter(createdDate, modifiedDate, fileSize, viewUrl, siteRelativeUrl, absoluteUrl, parentListTitle, contentTypesCol,
                            folderName, listTitle, usersCol, timeZoneNameValue, false, createdFormatedDate, createdByName, modifiedByName, initCreatedByValue, modifiedFormatedDate,countValue);
                        
                        string failureReason = string.Empty;
                        FillRuleRow(item);
                        MetadataRuleValidationResult ruleValidationResult = ValidateMetadataRules(out failureReason, itemRuleExpression, itemRuleKeyIndicator);
                        if (ruleValidationResult == MetadataRuleValidationResult.Satisfied && _TaskDefinition.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            prepareItemExportSuccess = true;
                        }
                        else if (ruleValidationResult == MetadataRuleValidationResult.NotSatisfied && !_TaskDefinition.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            prepareItemExportSuccess = true;
                        }
                    }
                    else
                    {
                        prepareItemExportSuccess = true;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "PrepareListItemExport", ex.Message);
            }
            finally
            {
                currentRowTableSource = null;
            }
            return prepareItemExportSuccess;
        }       

        // This version's runner itself (its constructor, the TaskRunnerBase overrides PerformExecute/OnBeforeExecute/OnExecute/
        // PerformRunner that the main version's base does not declare, and the steps they run over its own object wrappers, batch
        // and lookup files): the main version's run is TaskRunnerCore.RunTask's RunTask; when the main set is built
        // (MAIN_TASKRUNNERCORE), this stays out.
#if !MAIN_TASKRUNNERCORE
        #region "TaskRunnerCore Constructor"
        /// <summary>
        /// Every string field starts as empty or a fixed constant and every date as Now or
        /// MinValue, so later comparisons with string.Empty hold before the first row is processed.
        /// </summary>
        public TaskRunnerCore(string taskName, string taskType, ICredentials sourceCredential, ICredentials destinationCredential)
            : base(taskName, taskType, sourceCredential, destinationCredential)
        {
            cache = new SortedListCacheController();

            createdByValue = string.Empty;
            modifiedByValue = string.Empty;
            isFilterValidate = true;
            listRuleExpression = string.Empty;
            folderRuleExpression = string.Empty;
            itemRuleExpression = string.Empty;
            itemRuleKeyIndicator = string.Empty;
            folderRuleKeyIndicator = string.Empty;
            spListTimeZone = string.Empty;
            sourceListweb = true;
            stopExport = "";
            batchfailureReason = "";
            lookupfailerReason = "";
            attachmentsColSrc = "";
            attachmentsColDst = "";
            userMappingContentsSrc = string.Empty;
            userMappingContentsDest = string.Empty;
            initModifiedByValue = string.Empty;
            destinationListIdentifier = string.Empty;
            sourceListIdentifier = string.Empty;
            spSourceListUrl = string.Empty;
            destinationListUrl = string.Empty;
            listUrlTask1 = string.Empty;
            _attachmentColumn = "";
            folderPath = "";
            createdDate = DateTime.Now;
            CreatedDateDstTemp = DateTime.MinValue;
            modifiedDate = DateTime.Now;
            ModifiedDateDstTemp = DateTime.MinValue;
            ListLastModifDateTempDest = DateTime.Now;
            ListLastModifiedDate = DateTime.MinValue;
            ListCreatedDate = DateTime.Now;
            ListCreatedDateTemp = DateTime.MinValue;
            ListSourceDateValue = DateTime.MinValue;
            ListSourceDateTempVal = DateTime.Now;
            weburl = string.Empty;
            timeZoneDateTimeValue = Constant.LOCALTIME;
            timeZoneIdValue = Constant.LOCALTIME;
            listTitle = string.Empty;
            folderName = string.Empty;
            absoluteUrl = string.Empty;
            viewUrl = string.Empty;
            siteRelativeUrl = string.Empty;
            contentTypesCol = string.Empty;
            initFileUsersCol = string.Empty;
            permUser = string.Empty;
            parentListTitle = string.Empty;
            CreatedDate = DateTime.Now;
            ModifiedDate = DateTime.MinValue;
            ViewUrl = string.Empty;
            folderCreatedByName = Constant.LOCALTIME;
            folderModifiedByName = Constant.LOCALTIME;
            listTitleCol = string.Empty;
            folderNameCol = string.Empty;
            srcParentUrlPath = string.Empty;
            ServerRelativeUrlCol = string.Empty;
            folderContentTypesCol = string.Empty;
            timeZoneNameValue = string.Empty;
            usersCol = string.Empty;
            createdFormatedDate = string.Empty;
            initCreatedByValue = string.Empty;
            modifiedFormatedDate = string.Empty;
            countValue = string.Empty;
            modifiedByName = string.Empty;
            RENAById = "";
            RENByName = "";
            approvalStatusField = SPContentApprovalStatusType.Pending;
            userMappingParentListRows = "";
            contentApprovalStatusValue = "";
            itemRootPath = string.Empty;
            this.initHTMLField();
            this.InitializeForMetadataCondition();
        }
        #endregion

        #region "Tasks Widget - XPlica"
        /// <summary>
        /// Left empty on purpose, because the work is done in PerformRunner.
        /// </summary>
        internal override void PerformExecute()
        {
        }

        internal override bool OnBeforeExecute()
        {
            _globalItemsCount = 0;
            this.DeductFilteredDataFromRows();
            UpdateStatus();
            RefreshProgress();
            return true;

        }

        internal override bool OnExecute()
        {
            #region "To read metadata file - .CSV"
            // The lookup metadata file is read only when a name is set. Otherwise the lookup
            // failure reason is filled in.
            if (_TaskDefinition.Lookup.MetadataFile != string.Empty)
            {
                lookupfailerReason = string.Empty;
                if (_TaskDefinition.IsBatchFileUsedAsLookupFile)
                {
                    GetLookUpFileCountFromBatch(out _totalRows);
                }
                else
                {
                    GetLookUpFileCount();
                }
            }
            else
            {
                lookupfailerReason = Constant.CONST_EXCEPTION_MSG_SOURCE_AND_DESTINATION_CNNOT_BE_SAME;
            }
            #endregion

            #region "To Read Batch File - .XML"
            // The batch file is read only for SharePoint Online with a batch name given.
            if (sharePointType == Constant.CONST_SHAREPOINT_ONLINE && _TaskDefinition.BatchOptions.BatchFileName != string.Empty)
            {
                batchfailureReason = string.Empty;
                readBatchFile();
            }
            else
            {
                batchfailureReason = Constant.CONST_EXCEPTION_MSG_SOURCE_AND_DESTINATION_CNNOT_BE_SAME;
            }
            #endregion

            EstablishSPServerConnection();
            UpdateStatus();
            RefreshProgress();
            InitiateTimeZoneDateTime();

            // The metadata schema is exported once per task and only when at least one list,
            // folder or item rule is on, since only rule checking uses it.
            if (_TaskDefinition.ListRuleSettings.ApplyMigrationCondition || _TaskDefinition.FolderRuleSettings.ApplyMigrationCondition || _TaskDefinition.ItemRuleSettings.ApplyMigrationCondition)
            {
                this.ExportMetadataSchema();
            }

            _totalItems = -1;
            // _totalRows is taken again from the export items here, replacing the count that the
            // batch lookup read above may have set.
            _totalRows = _TaskDefinition.ExportItems.GetTotalRowCount();
            // One row's share of the progress bar in percent. With 4 rows it is 25. With 0 rows
            // the double division gives infinity instead of throwing, and the loop does not run.
            percentStep = 1.0 / (double)_totalRows * 100.0;
            ProcessIndexMax = 1.0;
            ProcessIndex = 0.0;
            return true;
        }

        /// <summary>
        /// Creates the per-task metadata folder under common app data when it is missing. Settings
        /// come from the ini file only when that file already exists. Any failure is logged and not
        /// thrown.
        /// </summary>
        internal void InitiateTimeZoneDateTime()
        {
            try
            {
                string commonAppDataFolderPath = ApplicationPaths.GetCommonAppDataFolder();
                tempFolderPath = commonAppDataFolderPath + Constant.XPLICA_METADATA + taskId;
                iniFilePath = tempFolderPath + Constant.METADATA_INI_NAME;

                if (!System.IO.Directory.Exists(tempFolderPath))
                {
                    System.IO.Directory.CreateDirectory(tempFolderPath);
                }
                GetListTimeZoneInfo();
                if (System.IO.File.Exists(iniFilePath))
                {
                    this.ReadRequiredStringFromIniFile(iniFilePath);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "InitiateTimeZoneDateTime", ex.Message);
            }

        }

        internal override void PerformRunner()
        {
            string previousSourceUrl = string.Empty, previousDestinationUrl = string.Empty,
            sourceFailureReason = string.Empty, destinationFailureReason = string.Empty, sourceClientValART_ID = string.Empty, srcResidualField = string.Empty;
            string srcRenamedBy = string.Empty;

            // This local hides the field of the same name. The rows read here are not the ones
            // ValidateMetadataRules reads.
            DataRow currentRowTableSource = null;

            if (OnBeforeExecute() && OnExecute())
            {
                var jo = 0;
                // index and jo advance together, but index is stepped back when a row lacks a
                // source or destination, while jo keeps going. Such rows therefore don't count
                // toward _totalRows, and paging moves on to the next stored row.
                for (var index = 0; index < _totalRows; index++, jo++)
                {
                    // Cleared at the start of every pass so a failed page read leaves null, and
                    // the row is then skipped by the check below instead of reusing the previous
                    // row.
                    currentRowTableSource = null;
                    try
                    {
                        // Reads exactly one row per pass into ContentTable, so Rows[0] is always
                        // the row for page jo.
                        _TaskDefinition.ExportItems.ReadPage(jo, 1, false);
                        currentRowTableSource = _TaskDefinition.ExportItems.ContentTable.Rows[0];


                        if (sharePointType == Constant.CONST_SHAREPOINT_ONLINE && _TaskDefinition.IsBatchFileUsedAsLookupFile)
                        {
                            _TaskDefinition.Lookup.ReadPage(jo, 1, false);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "PerformRunner", ex.Message);
                        currentRowTableSource = null;
                    }
                    if (currentRowTableSource != null)
                    {
                        // Checked only once a row has been read, so a cancellation takes effect
                        // between rows and never inside one.
                        if (!CanProceed) break;

                        ProcessIndexMax = 1.0;
                        ProcessIndex = 0.0;

                        isFilterValidate = false;

                        curentProgress = index;

                        // DBNull becomes an empty string here, and that empty value later makes
                        // the row be skipped.
                        sourceLOOK_UP_ID = (System.DBNull.Value.Equals(currentRowTableSource[Constant.CONST_SOURCE_LOOK_UP_TITLE]) ? string.Empty : currentRowTableSource[Constant.CONST_SOURCE_LOOK_UP_TITLE].ToString());
                        sourceLOOK_UP_ID = Replace(sourceLOOK_UP_ID);

                        destinationLOOK_UP_ID = (System.DBNull.Value.Equals(currentRowTableSource[Constant.CONST_DESTINATION_LOOK_UP_TITLE]) ? string.Empty : currentRowTableSource[Constant.CONST_DESTINATION_LOOK_UP_TITLE].ToString());

                        destinationLOOK_UP_ID = Replace(destinationLOOK_UP_ID);


                        // To identify the object type
                        if (_TaskDefinition.GetSourceSharePointType() == Constant.CONST_SHAREPOINT_ON_PREMISE)
                        {
                            if (currentRowTableSource.Table.Columns.IndexOf(Constant.CONST_CLIENT_SCHEMA_PATH_COLUMN) != -1)
                            {
                                sourceClientValART_ID = (System.DBNull.Value.Equals(currentRowTableSource[Constant.CONST_CLIENT_SCHEMA_PATH_COLUMN]) ? string.Empty : currentRowTableSource[Constant.CONST_CLIENT_SCHEMA_PATH_COLUMN].ToString());
                            }
                        }
                        else if (_TaskDefinition.GetSourceSharePointType() == Constant.CONST_SHAREPOINT_ONLINE)
                        {
                            // For online sources the object type comes from the suffix of the
                            // lookup value, and the suffix, from the last minus sign on, is cut
                            // off. A value with none of the known suffixes keeps its full text and
                            // is treated as a library.
                            if (sourceLOOK_UP_ID.EndsWith(FormSchemaDataType.FWP_SCHEMA_PATH_LIST_EXT))
                            {
                                sourceClientValART_ID = Constant.OBJECT_TYPE_LIST;
                                // LastIndexOf returns -1 when there is no minus sign, and
                                // Substring(0, -1) then throws; that exception is not caught
                                // inside this loop.
                                sourceLOOK_UP_ID = Replace(sourceLOOK_UP_ID.Substring(0, sourceLOOK_UP_ID.LastIndexOf(Constant.MINUS_SYMBOL)));
                            }
                            else if (sourceLOOK_UP_ID.EndsWith(FormSchemaDataType.ASPX_SCHEMA_PATH_LIST_LIB_EXT))
                            {
                                sourceClientValART_ID = Constant.OBJECT_TYPE_LIBRARY;
                                sourceLOOK_UP_ID = Replace(sourceLOOK_UP_ID.Substring(0, sourceLOOK_UP_ID.LastIndexOf(Constant.MINUS_SYMBOL)));
                            }
                            else if (sourceLOOK_UP_ID.EndsWith(FormSchemaDataType.ASPX_SCHEMA_PATH_FOLDER_EXT))
                            {
                                sourceClientValART_ID = Constant.OBJECT_TYPE_FOLDER;
                                sourceLOOK_UP_ID = Replace(sourceLOOK_UP_ID.Substring(0, sourceLOOK_UP_ID.LastIndexOf(Constant.MINUS_SYMBOL)));
                            }
                            else if (sourceLOOK_UP_ID.EndsWith(FormSchemaDataType.ASPX_SCHEMA_PATH_ITEM_EXT))
                            {
                                sourceClientValART_ID = Constant.OBJECT_TYPE_ITEM;
                                sourceLOOK_UP_ID = Replace(sourceLOOK_UP_ID.Substring(0, sourceLOOK_UP_ID.LastIndexOf(Constant.MINUS_SYMBOL)));
                            }
                            else
                            {
                                sourceClientValART_ID = Constant.OBJECT_TYPE_LIBRARY;
                            }
                        }
                        SetObjectType(sourceClientValART_ID);

                        // To read the residual columns for mapping
                        if (sharePointType == Constant.CONST_SHAREPOINT_ON_PREMISE)
                        {
                            if (currentRowTableSource.Table.Columns.IndexOf(Constant.CONST_ITEM_RESIDUAL_COLUMN) != -1)
                            {
                                srcResidualField = (System.DBNull.Value.Equals(currentRowTableSource[Constant.CONST_ITEM_RESIDUAL_COLUMN]) ? string.Empty : currentRowTableSource[Constant.CONST_ITEM_RESIDUAL_COLUMN].ToString());
                            }
                            if (currentRowTableSource.Table.Columns.IndexOf(Constant.CONST_RENAMED_ON_SRC_SIDE_COLUMN) != -1)
                            {
                                srcRenamedBy = (System.DBNull.Value.Equals(currentRowTableSource[Constant.CONST_RENAMED_ON_SRC_SIDE_COLUMN]) ? string.Empty : currentRowTableSource[Constant.CONST_RENAMED_ON_SRC_SIDE_COLUMN].ToString());
                            }
                            SetResidualFields(srcResidualField, srcRenamedBy);
                        }

                        sourceListIdentifier = string.Empty;
                        destinationListIdentifier = string.Empty;
                        _attachmentColumn = _TaskDefinition.AttachmentSettings.AttachmentColumn;
                        if (sharePointType == Constant.CONST_SHAREPOINT_ONLINE && currentRowTableSource.Table.Columns.IndexOf(Constant.CONST_SOURCE_LIST_ID_COLUMN) != -1)
                        {
                            sourceListIdentifier = (System.DBNull.Value.Equals(currentRowTableSource[Constant.CONST_SOURCE_LIST_ID_COLUMN]) ? string.Empty : currentRowTableSource[Constant.CONST_SOURCE_LIST_ID_COLUMN].ToString());
                        }

                        initSPSourceitemUrlPath = sourceLOOK_UP_ID;
                        sourceitemUrlPath = sourceLOOK_UP_ID;
                        initSPDestinationitemUrlPath = destinationLOOK_UP_ID;
                        destinationitemUrlPath = destinationLOOK_UP_ID;
                        totalItemCount = Constant.ZERO_UNDEFINED_PAGE_INDEX;
                        exportedItemCount = Constant.ZERO_UNDEFINED_PAGE_INDEX;
                        failedItemCount = Constant.ZERO_UNDEFINED_PAGE_INDEX;
                        failurereason = String.Empty;
                        reason = String.Empty;
                        statusCode = 0;
                        InitialToRow();

                        if (sourceLOOK_UP_ID == string.Empty || destinationLOOK_UP_ID == string.Empty)
                        {
                            // Undoes the loop increment so this row is not counted. With 3 rows
                            // where the second is blank, the loop reads pages 0 to 3 and still
                            // processes three complete rows.
                            index--;
                        }
                        else
                        {
                            // The export items connection is closed before the last counted row is
                            // processed, since no further page is read after it. A blank row
                            // skipped earlier moves this point one page later.
                            if (index == _totalRows - 1)
                            {
                                try
                                {
                                    _TaskDefinition.ExportItems.CloseConnection();
                                }
                                catch (Exception ex)
                                {
                                    ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "PerformRunner", ex.Message);
                                    currentRowTableSource = null;
                                }
                            }

                            bool connectionChanged = false;
                            currentStatus = Constant.STATUS_CONNECTING;
                            initSPSourceitemUrlPath = sourceLOOK_UP_ID;
                            sourceitemUrlPath = sourceLOOK_UP_ID;
                            initSPDestinationitemUrlPath = destinationLOOK_UP_ID;
                            destinationitemUrlPath = destinationLOOK_UP_ID;
                            totalItemCount = Constant.ZERO_UNDEFINED_PAGE_INDEX;
                            exportedItemCount = Constant.ZERO_UNDEFINED_PAGE_INDEX;
                            failedItemCount = Constant.ZERO_UNDEFINED_PAGE_INDEX;
                            sourceLibraryName = String.Empty;
                            destinationLibraryName = String.Empty;
                            InitialToRow();

                            // A reconnect happens only on the first row, or when the new source is
                            // neither the same URL (case-insensitive) nor beneath the previous web
                            // URL plus the separator. Rows under the same web reuse the open
                            // connection.
                            if (previousSourceUrl == string.Empty || (string.Compare(previousSourceUrl, sourceLOOK_UP_ID, true, CultureInfo.InvariantCulture) != 0 && !StringUtility.StartsWith(sourceLOOK_UP_ID.ToLower(), previousSourceUrl.ToLower() + Constant.URL_SEPARATOR)))
                            {
                                connectionChanged = true;
                                if (srcspWeb != null)
                                {
                                    srcspWeb.Dispose();
                                    srcspWeb = null;
                                }

                                TaskRunnerEventSource.SetConnectionStatus(true);
                                authoriseux = new SharePointAuthenticationProvider(this.SourceCredential, GetAuthenticationMode());
                                srcspWeb = GetSPWeb(sourceLOOK_UP_ID, authoriseux, TaskRunnerCore.SharePointEnvironment.SourceSharePoint);
                                // failurereason is read right after GetSPWeb, so any reason set
                                // while connecting becomes the source reason. If none was set, the
                                // default no-reason text is used.
                                sourceFailureReason = (failurereason == string.Empty) ? Constant.CONST_EXCEPTION_MSG_NO_REASON_REPORTED : failurereason;
                            }


                            // Same reuse rule as for the source, applied separately, so either
                            // side can reconnect while the other keeps its web.
                            if (previousDestinationUrl == string.Empty || (string.Compare(previousDestinationUrl, destinationLOOK_UP_ID, true, CultureInfo.InvariantCulture) != 0 && !StringUtility.StartsWith(destinationLOOK_UP_ID.ToLower(), previousDestinationUrl.ToLower() + Constant.URL_SEPARATOR)))
                            {
                                connectionChanged = true;
                                if (dstspWeb != null)
                                {
                                    CloseSPConnections(dstspSite, this.DestinationCredential);
                                    dstspWeb.Dispose();
                                    dstspWeb = null;
                                }
                                TaskRunnerEventSource.SetConnectionStatus(true);
                                authoriused = new SharePointAuthenticationProvider(this.DestinationCredential, GetAuthenticationMode());
                                dstspWeb = GetSPWeb(destinationLOOK_UP_ID, authoriused, TaskRunnerCore.SharePointEnvironment.DestinationSharePoint);

                                // A destination web whose version family is Unknown is dropped and
                                // the row is reported with the version mismatch reason, the same
                                // as if the connection had failed.
                                if (dstspWeb != null && dstspWeb.GetSPWeb().GetVersion().GetVersionFamilyEnum() == SPVersionFamily.Unknown)
                                {
                                    dstspWeb.Dispose();
                                    dstspWeb = null;
                                    destinationFailureReason = Constant.CONST_EXCEPTION_VERIONS_NOT_MATCHING;
                                }
                                else
                                {
                                    destinationFailureReason = (failurereason == string.Empty) ? Constant.CONST_EXCEPTION_MSG_NO_REASON_REPORTED : failurereason;
                                }
                            }

                            TaskRunnerEventSource.SetConnectionStatus(false);

                            // The failure branches below run only on the pass that reconnected. On
                            // later passes that reuse the webs, a null web or list falls through
                            // to the log-and-skip branch further down.
                            if (connectionChanged)
                            {
                                if (srcspWeb != null && dstspWeb != null)
                                {
                                    // The actual web URLs are stored, not the row values, so later
                                    // rows under the same web pass the prefix test and don't
                                    // reconnect.
                                    previousSourceUrl = srcspWeb.GetUrl();
                                    previousDestinationUrl = dstspWeb.GetUrl();
                                    InitializeConnectedWebs();
                                }
                                else if (!processList && !processListing)
                                {
                                    if (srcspWeb == null)
                                    {
                                        previousSourceUrl = string.Empty;
                                        // The URL is cleared so the next row is forced to try the
                                        // connection again.
                                        statusCode = -700;
                                        failurereason = sourceFailureReason;
                                        reason = Constant.STATUS_UPDATE_FAILED;
                                        SPSiteAuthenticationfaileDuetoException();
                                        UpdateStatus();
                                        // reason is set back to the default after UpdateStatus has
                                        // recorded the failure text, so it does not carry into the
                                        // next row.
                                        reason = Constant.CONST_EXCEPTION_MSG_NO_REASON_REPORTED;
                                        RefreshProgress();
                                        // continue skips the status and result handling below, so
                                        // each failed connection is reported here, once, with
                                        // statusCode -700.
                                        continue;
                                    }
                                    if (dstspWeb == null)
                                    {
                                        previousDestinationUrl = string.Empty;
                                        statusCode = -700;
                                        failurereason = destinationFailureReason;
                                        reason = Constant.CONST_EXCEPTION_DESTINATION_CONNECTION_FAILED;
                                        SPSiteAuthenticationfaileDuetoException();
                                        UpdateStatus();
                                        reason = Constant.CONST_EXCEPTION_MSG_NO_REASON_REPORTED;
                                        RefreshProgress();
                                        continue;
                                    }
                                }
                                else if (processList && !processListing)
                                {
                                    if (dstsplist == null)
                                    {
                                        previousDestinationUrl = string.Empty;
                                        statusCode = -700;
                                        failurereason = Constant.CONST_EXCEPTION_MSG_SPLIST_CONNECTION_FAILED;
                                        reason = Constant.STATUS_DESTINATION_LIST_FAILED;
                                        SPSiteAuthenticationfaileDuetoException();
                                        UpdateStatus();
                                        reason = Constant.CONST_EXCEPTION_MSG_NO_REASON_REPORTED;
                                        RefreshProgress();
                                        continue;
                                    }
                                }
                                else if (!processList && processListing)
                                {
                                    if (dstspWeb == null)
                                    {
                                        // The destination URL is cleared so the next row is forced
                                        // to try the destination connection again.
                                        previousDestinationUrl = string.Empty;
                                        statusCode = -700;
                                        failurereason = destinationFailureReason;
                                        reason = Constant.CONST_EXCEPTION_DESTINATION_CONNECTION_FAILED;
                                        SPSiteAuthenticationfaileDuetoException();
                                        UpdateStatus();
                                        reason = Constant.CONST_EXCEPTION_MSG_NO_REASON_REPORTED;
                                        RefreshProgress();
                                        continue;
                                    }
                                }
                                else
                                {
                                    if (srcsplist == null)
                                    {
                                        previousSourceUrl = string.Empty;
                                        statusCode = -700;
                                        failurereason = Constant.CONST_EXCEPTION_MSG_LIST_NOT_FOUND;
                                        reason = Constant.STATUS_SOURCE_LIST_FAILED;
                                        SPSiteAuthenticationfaileDuetoException();
                                        UpdateStatus();
                                        reason = Constant.CONST_EXCEPTION_MSG_LIST_NOT_FOUND;
                                        RefreshProgress();
                                        continue;
                                    }
                                    if (dstsplist == null)
                                    {
                                        previousDestinationUrl = string.Empty;
                                        statusCode = -700;
                                        failurereason = Constant.CONST_EXCEPTION_MSG_LIST_NOT_FOUND;
                                        reason = Constant.STATUS_DESTINATION_LIST_FAILED;
                                        SPSiteAuthenticationfaileDuetoException();
                                        UpdateStatus();
                                        reason = Constant.CONST_EXCEPTION_MSG_LIST_NOT_FOUND;
                                        RefreshProgress();
                                        continue;
                                    }
                                }
                            }

                            if (srcspWeb != null && dstspWeb != null)
                            {
                                TaskRunnerShared.Instance.SourceListTimeZone = srcspWeb.GetTimeZoneName();
                                TaskRunnerShared.Instance.BaseType = srcspWeb.GetBaseType();
                                TaskRunnerShared.Instance.sourceWeb = srcspWeb.GetSPWeb();
                                if (!IsSPWebTemplateMigrateSuccessful())
                                {
                                    continue;
                                }
                            }
                            else if (srcsplist != null && dstsplist != null)
                            {
                                Pelvera.XPlica.Exporting.SPObjectModelWrapper.SPListTemplate sourceTemplate = srcsplist.GetListTemplate();
                                Pelvera.XPlica.Exporting.SPObjectModelWrapper.SPListTemplate destinationTemplate = dstsplist.GetListTemplate();
                                // A template with a non-empty feature id takes the template path.
                                // A null template or Guid.Empty takes the plain list copy.
                                if (sourceTemplate != null && !object.Equals(sourceTemplate.GetFeatureId(), Guid.Empty))
                                {
                                    ProcessListByTemplate(sourceTemplate, destinationTemplate, ref sourceFailureReason, ref previousSourceUrl, ref destinationFailureReason, ref previousDestinationUrl);
                                }
                                else
                                {
                                    ProcessList(srcsplist, dstsplist, ref sourceFailureReason, ref previousSourceUrl, ref destinationFailureReason, ref previousDestinationUrl);
                                }
                            }
                            else
                            {
                                ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "PerformRunner", Constant.CONST_LOG_MSG_CONNECTION_UNAVAILABLE, Constant.CONST_LOG_MSG_ROW_SKIPPED);
                            }

                            // None is treated as Complete, so a row where nothing was exported
                            // still reports completed, or completed with errors when
                            // failedItemsCount is above 0.
                            if (exportResult == ExportResult.Complete || exportResult == ExportResult.None)
                            {
                                if (failedItemsCount > 0)
                                {
                                    reason = Constant.STATUS_COMPLETED_WITH_ERRORS;
                                }
                                else
                                {
                                    reason = Constant.STATUS_COMPLETED;
                                }
                            }
                            else if (exportResult == ExportResult.CouldntContinue)
                            {
                                reason = Constant.STATUS_COMPLETED_WITH_ERRORS;
                            }
                            else if (exportResult == ExportResult.InCompleteByEvalLimit)
                            {
                                reason = Constant.STATUS_STOPPED_AT_EVALUATION_LIMIT;
                            }
                            else if (exportResult == ExportResult.InCompleteByCancellation)
                            {
                                reason = Constant.STATUS_CANCELLED;
                            }

                            isFilterValidate = true;
                            progressPercentage = 100;
                            // _totalItems starts at -1 in OnExecute, so after the first finished
                            // row it is 0.
                            _totalItems++;

                            InitialToRow();
                            UpdateStatus();
                            RefreshProgress();

                            // An evaluation limit or a cancellation stops the whole task after
                            // this row's status is written, while CouldntContinue only marks the
                            // row and moves on.
                            if (exportResult == ExportResult.InCompleteByEvalLimit || exportResult == ExportResult.InCompleteByCancellation)
                            {
                                break;
                            }
                        }
                    }
                }
            }

            CompleteExport();
        }

        /// <summary>
        /// Runs only after both webs connect on a row that changed connections. The reference
        /// column, field mappings, rule expressions and user mappings are rebuilt for the new pair
        /// of webs, and the row counters are then reset. An exception stops the remaining steps but
        /// still lets the row go on.
        /// </summary>
        private void InitializeConnectedWebs()
        {
            try
            {
                ResetWebCache();
                // The reference column is applied unless both webs have base type 1.
                if (srcspWeb.GetBaseType() != 1 || dstspWeb.GetBaseType() != 1)
                {
                    if (_TaskDefinition.ItemOptions.ReferenceColumnOption == ReferenceColumnOption.UseSpecificReference)
                    {
                        ApplySpecificReferenceColumn();
                    }
                    else if (_TaskDefinition.ItemOptions.ReferenceColumnOption == ReferenceColumnOption.UseDefaultTemplate)
                    {
                        ApplyDefaultTemplateReferenceColumn(srcspWeb.GetWebTemplate());
                    }
                }
                LoadFieldMappings();
                if (_TaskDefinition.ListRuleSettings.ApplyMigrationCondition || _TaskDefinition.FolderRuleSettings.ApplyMigrationCondition || _TaskDefinition.ItemRuleSettings.ApplyMigrationCondition)
                {
                    // stopExport is cleared here so rule-based exports for the new webs are not
                    // blocked by an earlier stop.
                    stopExport = string.Empty;
                    BuildFolderRuleExpression(_TaskDefinition.FolderMetadataRules);
                    BuildItemRuleExpression(_TaskDefinition.ItemMetadataRules);
                }
                LoadUserMappings();
                SetCurrentWebs(srcspWeb, dstspWeb);
                initSPSourceitemUrlPath = sourceLOOK_UP_ID;
                sourceitemUrlPath = sourceLOOK_UP_ID;
                sourceLibraryName = String.Empty;
                initSPDestinationitemUrlPath = destinationLOOK_UP_ID;
                destinationitemUrlPath = destinationLOOK_UP_ID;
                destinationLibraryName = String.Empty;
                totalItemCount = Constant.ZERO_UNDEFINED_PAGE_INDEX;
                exportedItemCount = Constant.ZERO_UNDEFINED_PAGE_INDEX;
                failedItemCount = Constant.ZERO_UNDEFINED_PAGE_INDEX;
                failurereason = String.Empty;
                reason = String.Empty;
                statusCode = 0;
                InitializeReport();
                DeductFilteredDataFromRows();
            }
            catch (Exception ex)
            {
                ErrorLogger.GetInstance().WriteToLog("XPlicaComponent", "InitializeConnectedWebs", ex.Message);
            }
        }
        #endregion
#endif
    }
}
