/*
 * Turns the task's saved metadata rules for files and for folders into condition query strings,
 * and builds the empty rule tables those conditions are checked against.
 * PrepareFileMetadataRuleTableStructure and PrepareFolderMetadataRuleTableStructure each clone the
 * schema of _metadataTable, add fixed columns for local imports, and then rewrite each rule. A
 * rule whose value names a relative period such as this week or last month is expanded into
 * concrete start and end dates taken from PrepareDateRange. Both methods write the shared
 * _applyImportConditionForFolders flag. PrepareMetadataRule then runs per item, clearing the file
 * rule table and filling the last-import placeholders in a copy of the file query with dates from
 * that item.
 */
namespace Pelvera.Dockit.Importing.ProcessManagement
{
    #region Using Directives.

    using System;
    using System.Collections.ObjectModel;
    using System.Text;
    using Pelvera.Dockit.Importing.Model;
    using Pelvera.Common.Helper;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.DMS;
    using System.Data;
    using System.Security.Permissions;
    using Microsoft.SharePoint.Client;
    using System.Globalization;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.Windows.FileSystem;
    using Pelvera.Dockit.Importing.UI;
    using Pelvera.Dockit.Importing.BO;

    #endregion
    /// <summary>
    /// The class provides documents import functionalities.
    /// </summary>
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, Pelvera.DocKIT.ITaskRunner, ICheckSumUpdater
    {
        #region Class Methods.

        #region PrepareDateRange.
        /// <summary>
        /// Prepares the Date Range.
        /// </summary>
        /// <param name="rangeSpecifier">Specifies the range.</param>
        /// <param name="startDate">Returns the Start Date.</param>
        /// <param name="endDate">Returns the End Date.</param>
        private void PrepareDateRange(DateRangeEnum rangeSpecifier, out DateTime startDate, out DateTime endDate)
        {
            DayOfWeek dayOfWeek;
            DateTime dt;
            // Both results start at DateTime.MinValue, so a specifier matched by none of the
            // branches below returns MinValue for start and end. ChangedOnToday and
            // ChangedOnYesterday set only the end date and leave the start at MinValue.
            DateTime returnStartDate = DateTime.MinValue;
            DateTime returnEndDate = DateTime.MinValue;

            #region This Week

            if (rangeSpecifier == DateRangeEnum.WithinThisWeek)
            {
                // DateTime.Today already has a zero time part, so .Date changes nothing and every
                // range below runs from midnight to midnight.
                returnEndDate = DateTime.Today.Date;
                dayOfWeek = returnEndDate.DayOfWeek;
                try
                {
                    // Moves back to the most recent Sunday, counting today: on a Wednesday the
                    // start is today minus 3 days, a Sunday, and the end is today. On a Sunday
                    // both ends are the same day.
                    switch (dayOfWeek)
                    {
                        case DayOfWeek.Sunday:
                            returnStartDate = returnEndDate;
                            break;
                        case DayOfWeek.Monday:
                            returnStartDate = returnEndDate.AddDays(-1);
                            break;
                        case DayOfWeek.Tuesday:
                            returnStartDate = returnEndDate.AddDays(-2);
                            break;
                        case DayOfWeek.Wednesday:
                            returnStartDate = returnEndDate.AddDays(-3);
                            break;
                        case DayOfWeek.Thursday:
                            returnStartDate = returnEndDate.AddDays(-4);
                            break;
                        case DayOfWeek.Friday:
                            returnStartDate = returnEndDate.AddDays(-5);
                            break;
                        case DayOfWeek.Saturday:
                            returnStartDate = returnEndDate.AddDays(-6);
                            break;
                        // DayOfWeek has exactly the seven values handled above, so this branch
                        // logs only if the day falls outside them, and then the start stays at
                        // MinValue.
                        default:
                            // Log unexpeced error.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorLookingAtCurrentDay, Constants.ErrorFromGettingCurrentDayRange);
                            break;
                    }
                }
                catch (Exception exp)
                {
                    // A failure is logged and not rethrown, so the caller still gets the dates as
                    // they stood when the error happened.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorLookingAtCurrentDay, exp.Message);
                }
            }

            #endregion

            #region This Month

            else if (rangeSpecifier == DateRangeEnum.WithinThisMonth)
            {
                try
                {
                    returnEndDate = DateTime.Today.Date;
                    // Subtracting Day - 1 days lands on the first of the month: on the 17th it
                    // takes away 16 days and gives the 1st, and on the 1st it takes away 0.
                    returnStartDate = returnEndDate.AddDays(-(returnEndDate.Day - 1));
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ExcepWhileGetThisMonthDateRange, exp.Message);
                }
            }

            #endregion

            #region Last Week

            else if (rangeSpecifier == DateRangeEnum.WithinLastWeek)
            {
                dt = DateTime.Today.Date;
                dayOfWeek = dt.DayOfWeek;
                try
                {
                    // Each case moves back to the Saturday before the current Sunday-to-Saturday
                    // week. On Sunday that is yesterday (minus 1). On Wednesday it is minus 4. On
                    // Saturday it is minus 7, the previous Saturday and not today.
                    switch (dayOfWeek)
                    {
                        case DayOfWeek.Sunday:
                            returnEndDate = dt.AddDays(-1);
                            break;
                        case DayOfWeek.Monday:
                            returnEndDate = dt.AddDays(-2);
                            break;
                        case DayOfWeek.Tuesday:
                            returnEndDate = dt.AddDays(-3);
                            break;
                        case DayOfWeek.Wednesday:
                            returnEndDate = dt.AddDays(-4);
                            break;
                        case DayOfWeek.Thursday:
                            returnEndDate = dt.AddDays(-5);
                            break;
                        case DayOfWeek.Friday:
                            returnEndDate = dt.AddDays(-6);
                            break;
                        case DayOfWeek.Saturday:
                            returnEndDate = dt.AddDays(-7);
                            break;
                    }
                    // Six days before that Saturday is the Sunday that opens the same week, so the
                    // range covers the full previous week of seven days, both ends included.
                    returnStartDate = returnEndDate.AddDays(-6);
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorLookingAtDayForWeekRange, exp.Message);
                }
            }

            #endregion

            #region Last Month

            else if (rangeSpecifier == DateRangeEnum.WithinLastMonth)
            {
                try
                {
                    dt = DateTime.Today;
                    returnEndDate = dt.Date;
                    // Going back by the day-of-month number lands on the last day of the previous
                    // month: on 17 March it takes away 17 days and gives the last day of February.
                    returnEndDate = returnEndDate.AddDays(-(returnEndDate.Day));
                    // The same first-of-month step as the this-month branch, applied to that last
                    // day: from the 28th it takes away 27 days and gives the 1st of the previous
                    // month.
                    returnStartDate = returnEndDate.AddDays(-(returnEndDate.Day - 1));
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorLookingAtDateForMonthRange, exp.Message);
                }
            }

            #endregion

            #region Changed On Today

            else if (rangeSpecifier == DateRangeEnum.ChangedOnToday)
            {
                try
                {
                    // Only the end date is set here; the query-building code uses just this date
                    // for a single-day equal condition.
                    returnEndDate = DateTime.Today.Date;
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorLookingAtDateForTodayRange, exp.Message);
                }
            }

            #endregion

            #region Changed On Yesterday

            else if (rangeSpecifier == DateRangeEnum.ChangedOnYesterday)
            {
                try
                {
                    dt = DateTime.Today;
                    returnEndDate = dt.Date;
                    // Yesterday at midnight becomes the end date, and the start stays MinValue as
                    // for today.
                    returnEndDate = returnEndDate.AddDays(-1);
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorLookingAtDateForYesterdayRange, exp.Message);
                }
            }

            #endregion

            #region Last Week

            else if (rangeSpecifier == DateRangeEnum.LastOneWeek)
            {
                try
                {
                    returnEndDate = DateTime.Today.Date;
                    // Today minus 6 gives seven calendar days with today counted, for example the
                    // 4th to the 10th.
                    returnStartDate = returnEndDate.AddDays(-6);
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorLookingAtDateForPreceding7DaysRng, exp.Message);
                }
            }

            #endregion

            #region Last 14 Days

            else if (rangeSpecifier == DateRangeEnum.LastTwoWeek)
            {
                try
                {
                    returnEndDate = DateTime.Today.Date;
                    // Today minus 13 gives fourteen calendar days with today counted, for example
                    // the 1st to the 14th.
                    returnStartDate = returnEndDate.AddDays(-13);
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorLookingAtDateForPreceding14DaysRng, exp.Message);
                }
            }

            #endregion
            // The out parameters are assigned only here, after the chosen branch, so a branch that
            // failed part way still returns whatever it had set.
            startDate = returnStartDate;
            endDate = returnEndDate;
        }

        #endregion

        #region PrepareFileMetadataRuleTableStructure.
        /// <summary>
        /// Prepare the Metadata rule temp Table.
        /// </summary>
        private void PrepareFileMetadataRuleTableStructure()
        {
            // Set from the file rule settings inside the try, so a failure reading
            // _taskSettings.Rule is logged by the outer catch and no query is built.
            bool applyImportCondition = false;

            try
            {
                applyImportCondition = _taskSettings.Rule.ApplyImportCondition;
                // A fresh table on every call; it is replaced by a clone below whenever a metadata
                // table exists.
                _fileMetadataRuleTable = new DataTable();
                if (_metadataTable != null)
                {
                    // DataTable.Clone copies the columns and constraints of _metadataTable but
                    // none of its rows, so the rule table starts out empty.
                    _fileMetadataRuleTable = _metadataTable.Clone();
                    foreach (DataColumn dc in _fileMetadataRuleTable.Columns)
                    {
                        // Each cloned column is renamed by appending Constants.ColumnZone. The
                        // fixed columns added below keep their plain names beside these suffixed
                        // ones.
                        dc.ColumnName += Constants.ColumnZone;
                    }
                }
                // Remote and OneDrive remote imports get only the cloned columns, and the fixed
                // file-property columns below are added for other task types only.
                if (_taskType != Constants.TaskTypeRemoteImporting && _taskType != Constants.TaskTypeOneDriveRemoteImporting) // Only displayed for local import
                {
                    ReadOnlyCollection<string> customProperties = null;
                    if (customProperties != null && customProperties.Count > 0)
                    {
                        foreach (string customProp in customProperties)
                        {
                            if (!_fileMetadataRuleTable.Columns.Contains(customProp))
                            {
                                _fileMetadataRuleTable.Columns.Add(new DataColumn(customProp, typeof(System.String)));
                            }
                        }
                    }
                    // DataColumnCollection.Add throws DuplicateNameException if a name is already
                    // in the table. Here that would land in the outer catch, which logs it and
                    // skips the rest of the columns and the whole query build.
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.NameColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.PathColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.FullPathColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.SourcePathColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.TitleColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.SubjectColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.ApprovalStatusColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.KeywordsColumn, typeof(System.String)));
                    // The date columns are typed DateTime, so any value later stored in them must
                    // convert to DateTime or be DBNull.
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.ChangedOn, typeof(System.DateTime)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.ModifiedDate, typeof(System.DateTime)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.CreatedDate, typeof(System.DateTime)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.AccessedDate, typeof(System.DateTime)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.ImportedDate, typeof(System.DateTime)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.CheckinCommentColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.ApproveMajorVersionColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.CheckoutCommentColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.ApprovalCommentColumn, typeof(System.String)));
                    // Document Version column info
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.VersionLabelColumn, typeof(System.String)));
                    // Folder level, the version user columns and the status columns are Int32; the
                    // moderation, approval reject and minor-published columns are strings even
                    // where their neighbours are numbers.
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.FolderLevelColumn, typeof(System.Int32)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.VersionsCreatedByColumn, typeof(System.Int32)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.VersionsModifiedByColumn, typeof(System.Int32)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.VersionsCreatedDateColumn, typeof(System.DateTime)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.VersionsModifiedDateColumn, typeof(System.DateTime)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.VersionsExpiredColumn, typeof(System.Int32)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.EnableModerationColumn, typeof(System.String)));
                    // Document Status info
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.RevisionColumn, typeof(System.Int32)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.ModerationStatusColumn, typeof(System.Int32)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.ApprovalLevelColumn, typeof(System.Int32)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.CheckinTypeColumn, typeof(System.Int32)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.ApprovalApproveTypeColumn, typeof(System.Int32)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.ApprovalRejectTypeColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.UiVersionColumn, typeof(System.Int32)));
                    // The only Boolean column in the table.
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.IsLockedColumn, typeof(System.Boolean)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.CheckoutStatusColumn, typeof(System.Int32)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.CheckoutUserColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.IsCheckedoutByColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.IsDraftCapableColumn, typeof(System.Int32)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.IsMinorPublishedColumn, typeof(System.String)));
                    _fileMetadataRuleTable.Columns.Add(new DataColumn(Constants.IsWebDocumentSetColumn, typeof(System.Int32)));
                }
                // The query string is rebuilt only when the file rule has import conditions
                // enabled; otherwise _fileImportConditionQuery keeps whatever it already held.
                if (applyImportCondition)
                {
                    try
                    {
                        MetadataRule metaDataRule = _taskSettings.Rule.Rules;
                        StringBuilder queryString = new StringBuilder();
                        // Each entry is one condition; the loop below reads its bracketed part and
                        // the value after it by position.
                        ReadOnlyCollection<string> rules = metaDataRule.Rules();
                        // Set true before the loop and cleared only by the key check at the end of
                        // each iteration, so one matching rule is enough to turn it off.
                        _applyImportConditionForFolders = true; // Which is used to import the parent folders (Scan mode we have not created metadata table manually manually but this things already handled for even equals operator)

                        #region For Importing Documents.

                        foreach (string rule in rules)
                        {
                            // Only the first opening and first closing bracket are used; if either
                            // is missing, IndexOf returns -1 and a Substring below can throw,
                            // which the inner catch logs before the query is assigned.
                            int start = rule.IndexOf(Constants.MetadataConditionOpenBrk);
                            int end = rule.IndexOf(Constants.MetadataConditionCloseBrk);
                            // The value is taken to start two characters after the closing
                            // bracket. For a rule of length 20 with the closing bracket at index
                            // 7, the value starts at index 9 and valuesLength is 20 - 9 = 11.
                            int valuesLength = rule.Length - (end + 2);

                            // The trimmed text between the brackets; it is also spliced into the
                            // range conditions built below.
                            string conditionOperator = rule.Substring(start + 1, end - (start + 1)).Trim();
                            string conditionalValue;
                            if (rule.EndsWith(Constants.MetadataEndCondtion))
                            {
                                // When the rule ends with the end marker, one character fewer is
                                // taken; with the numbers above that is 10 characters from index
                                // 9.
                                conditionalValue = rule.Substring(end + 2, valuesLength - 1).Trim();
                                int noIndex = 1;
                                // Each pass takes one more character off the end of the raw rule
                                // and trims again, until the value no longer ends with the end
                                // marker.
                                while (conditionalValue.EndsWith(Constants.MetadataEndCondtion))
                                {
                                    noIndex = noIndex + 1;
                                    conditionalValue = rule.Substring(end + 2, valuesLength - noIndex).Trim();
                                }
                            }
                            else
                            {
                                conditionalValue = rule.Substring(end + 2, valuesLength).Trim();
                            }

                            // The parsed value is compared with each relative-period placeholder
                            // by exact, case-sensitive string equality; a value with any other
                            // text falls to the final else and is kept unchanged.
                            if (conditionalValue == Constants.ChangedOnThisWeek)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                PrepareDateRange(DateRangeEnum.WithinThisWeek, out rangeStartDate, out rangeEndDate);

                                // The condition is assembled from the range start, the bracketed
                                // text and the range end. ToShortDateString uses the current
                                // culture, so the date text follows the machine's regional
                                // settings.
                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                // String.Replace swaps every occurrence of the placeholder in the
                                // rule, not only the value part, and the rewritten rule is what
                                // gets appended.
                                string changedCondition = rule.Replace(Constants.ChangedOnThisWeek, changedConditionInEnglish);
                                // Every rule is followed by the logical AND text, so all rules
                                // must hold together for an item to qualify.
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnThisMonth)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                // Uses the first of the current month up to today, as computed in
                                // PrepareDateRange.
                                PrepareDateRange(DateRangeEnum.WithinThisMonth, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnThisMonth, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnLastWeek)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                // Uses the whole previous Sunday-to-Saturday week, which never
                                // includes today.
                                PrepareDateRange(DateRangeEnum.WithinLastWeek, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnLastWeek, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnLastMonth)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                // Uses the first to the last day of the previous calendar month.
                                PrepareDateRange(DateRangeEnum.WithinLastMonth, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnLastMonth, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnToday)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                PrepareDateRange(DateRangeEnum.ChangedOnToday, out rangeStartDate, out rangeEndDate);

                                // The single-day form uses only the end date with the equal-start
                                // prefix, because the today range carries no start date.
                                string changedConditionInEnglish = Constants.CamlChangedOnEqualStart + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnToday, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnYesterDay)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                PrepareDateRange(DateRangeEnum.ChangedOnYesterday, out rangeStartDate, out rangeEndDate);

                                // Same single-day form as today, with yesterday's date.
                                string changedConditionInEnglish = Constants.CamlChangedOnEqualStart + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnYesterDay, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnNowDays)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                // The seven-day window ending today, unlike the calendar week used
                                // for this week and last week.
                                PrepareDateRange(DateRangeEnum.LastOneWeek, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnNowDays, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnTwoWeeks)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                // The fourteen-day window ending today.
                                PrepareDateRange(DateRangeEnum.LastTwoWeek, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnTwoWeeks, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else
                            {
                                // Rules without a relative-period value, including any last-import
                                // placeholders, go in as written; PrepareMetadataRule fills the
                                // last-import placeholders later for each item.
                                queryString.Append(rule + Constants.AndLogicalOperator);
                            }

                            // The same bracketed text as conditionOperator, read again for the
                            // folder flag check.
                            string metaKey = rule.Substring(start + 1, end - (start + 1)).Trim();
                            // The key must first end with the highlight constant
                            // (case-insensitive) and then equal one of the comment columns or the
                            // version column exactly, case-sensitive, before the flag is cleared.
                            if (metaKey.EndsWith(Constants.CheckOutUserIdMetadataHighlight, StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (metaKey == Constants.CheckinCommentColumn ||
                                    metaKey == Constants.CheckoutCommentColumn ||
                                    metaKey == Constants.ApprovalCommentColumn ||
                                    metaKey == Constants.VersionColumn
                                    )
                                {
                                    _applyImportConditionForFolders = false;
                                }
                            }

                        }

                        #endregion

                        // no need to compare the folder Level.
                        _applyImportConditionForFolders = _applyImportConditionForFolders || _taskType == Constants.TaskTypeRemoteImporting || _taskType == Constants.TaskTypeOneDriveRemoteImporting;
                        // Assigned only after every rule parsed, so an exception in the loop
                        // leaves the previous query in place. Trim strips surrounding whitespace
                        // only.
                        _fileImportConditionQuery = queryString.ToString().Trim();
                    }
                    catch (Exception exp)
                    {
                        // Parse and build failures are logged here and do not stop the task; the
                        // rule table built above stays in place.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorFromBuildingQueryFile, exp.Message);
                    }
                }
            }
            catch (Exception exp)
            {
                // Catches failures in the table build, including reading the settings, so the
                // method never throws to its caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorFromApplyingMetadaConditionForFile, exp.Message);
            }
        }
        #endregion

        #region PrepareFolderMetadataRuleTableStructure.
        /// <summary>
        /// Prepare the Metadata rule temp Table.
        /// </summary>
        private void PrepareFolderMetadataRuleTableStructure()
        {
            // Mirrors the file method, but reads the folder rule settings and writes
            // _folderMetadataRuleTable and _folderImportConditionQuery.
            bool applyImportCondition = false;
            try
            {


                applyImportCondition = _taskSettings.FolderRule.ApplyImportCondition;
                _folderMetadataRuleTable = new DataTable();
                if (_metadataTable != null)
                {
                    // Clones the same _metadataTable schema as the file table, with the same
                    // column-name suffix.
                    _folderMetadataRuleTable = _metadataTable.Clone();
                    foreach (DataColumn dc in _folderMetadataRuleTable.Columns)
                    {
                        dc.ColumnName += Constants.ColumnZone;
                    }
                }
                // As for files, remote and OneDrive remote imports keep only the cloned columns.
                if (_taskType != Constants.TaskTypeRemoteImporting && _taskType != Constants.TaskTypeOneDriveRemoteImporting) // Only displayed for local import
                {
                    ReadOnlyCollection<string> customProperties = null;
                    if (customProperties != null && customProperties.Count > 0)
                    {
                        foreach (string customProp in customProperties)
                        {
                            if (!_folderMetadataRuleTable.Columns.Contains(customProp))
                            {
                                _folderMetadataRuleTable.Columns.Add(new DataColumn(customProp, typeof(System.String)));
                            }
                        }
                    }
                    // Folders get only the date columns and a string unique-id column, not the
                    // file property, version and status columns.
                    _folderMetadataRuleTable.Columns.Add(new DataColumn(Constants.ChangedOn, typeof(System.DateTime)));
                    _folderMetadataRuleTable.Columns.Add(new DataColumn(Constants.ModifiedDate, typeof(System.DateTime)));
                    _folderMetadataRuleTable.Columns.Add(new DataColumn(Constants.CreatedDate, typeof(System.DateTime)));
                    _folderMetadataRuleTable.Columns.Add(new DataColumn(Constants.AccessedDate, typeof(System.DateTime)));
                    _folderMetadataRuleTable.Columns.Add(new DataColumn(Constants.ImportedDate, typeof(System.DateTime)));
                    _folderMetadataRuleTable.Columns.Add(new DataColumn(Constants.UniqueIdColumn, typeof(System.String)));
                }
                if (applyImportCondition)
                {
                    try
                    {
                        // The folder rule comes from its own settings object, so the file and
                        // folder queries can differ.
                        FolderMetadataRule metaDataRule = _taskSettings.FolderRule.Rules;
                        StringBuilder queryString = new StringBuilder();
                        ReadOnlyCollection<string> rules = metaDataRule.Rules();
                        // Writes the same shared flag as the file method; when both methods build
                        // a query, the one called last decides its value.
                        _applyImportConditionForFolders = true; // Which is used to import the parent folders (Scan mode we have not created metadata table manually manually but this things already handled for even equals operator)

                        #region For Importing Folders.

                        // Same parsing and placeholder expansion as for file rules, rule by rule.
                        foreach (string rule in rules)
                        {
                            int start = rule.IndexOf(Constants.MetadataConditionOpenBrk);
                            int end = rule.IndexOf(Constants.MetadataConditionCloseBrk);
                            int valuesLength = rule.Length - (end + 2);

                            string conditionOperator = rule.Substring(start + 1, end - (start + 1)).Trim();
                            string conditionalValue;
                            // Same end-marker stripping as the file loop: one character first,
                            // then one more per pass while the trimmed value still ends with the
                            // marker.
                            if (rule.EndsWith(Constants.MetadataEndCondtion))
                            {
                                conditionalValue = rule.Substring(end + 2, valuesLength - 1).Trim();
                                int noIndex = 1;
                                while (conditionalValue.EndsWith(Constants.MetadataEndCondtion))
                                {
                                    noIndex = noIndex + 1;
                                    conditionalValue = rule.Substring(end + 2, valuesLength - noIndex).Trim();
                                }
                            }
                            else
                            {
                                conditionalValue = rule.Substring(end + 2, valuesLength).Trim();
                            }

                            // Same placeholder comparisons and date ranges as the file loop,
                            // applied to folder rules.
                            if (conditionalValue == Constants.ChangedOnThisWeek)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                PrepareDateRange(DateRangeEnum.WithinThisWeek, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnThisWeek, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnThisMonth)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                PrepareDateRange(DateRangeEnum.WithinThisMonth, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnThisMonth, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnLastWeek)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                PrepareDateRange(DateRangeEnum.WithinLastWeek, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnLastWeek, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnLastMonth)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                PrepareDateRange(DateRangeEnum.WithinLastMonth, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnLastMonth, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnToday)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                PrepareDateRange(DateRangeEnum.ChangedOnToday, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnEqualStart + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnToday, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnYesterDay)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                PrepareDateRange(DateRangeEnum.ChangedOnYesterday, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnEqualStart + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnYesterDay, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnNowDays)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                PrepareDateRange(DateRangeEnum.LastOneWeek, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnNowDays, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else if (conditionalValue == Constants.ChangedOnTwoWeeks)
                            {
                                DateTime rangeStartDate, rangeEndDate;
                                PrepareDateRange(DateRangeEnum.LastTwoWeek, out rangeStartDate, out rangeEndDate);

                                string changedConditionInEnglish = Constants.CamlChangedOnGeqStart + rangeStartDate.ToShortDateString() + Constants.CamlChangedOnGeqSecondCond + conditionOperator + Constants.CamlChangedOnLeqEnd + rangeEndDate.ToShortDateString() + Constants.CamlChangedOnLeqEnd2;
                                string changedCondition = rule.Replace(Constants.ChangedOnTwoWeeks, changedConditionInEnglish);
                                queryString.Append(changedCondition + Constants.AndLogicalOperator);
                            }
                            else
                            {
                                // Rules without a relative-period value are appended unchanged,
                                // followed by the AND text.
                                queryString.Append(rule + Constants.AndLogicalOperator);
                            }

                            // For folders the key list that clears the flag has the three comment
                            // columns but not the version column.
                            string metaKey = rule.Substring(start + 1, end - (start + 1)).Trim();
                            if (metaKey.EndsWith(Constants.CheckOutUserIdMetadataHighlight, StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (metaKey == Constants.CheckinCommentColumn ||
                                    metaKey == Constants.CheckoutCommentColumn ||
                                    metaKey == Constants.ApprovalCommentColumn
                                    )
                                {
                                    _applyImportConditionForFolders = false;
                                }
                            }

                        }

                        #endregion

                        // no need to compare the folder Level.
                        _applyImportConditionForFolders = _applyImportConditionForFolders || _taskType == Constants.TaskTypeRemoteImporting || _taskType == Constants.TaskTypeOneDriveRemoteImporting;
                        // Stored separately from the file query; like that one, it is left
                        // unchanged if the loop threw.
                        _folderImportConditionQuery = queryString.ToString().Trim();
                    }
                    catch (Exception exp)
                    {
                        // Logs with the same message constants as the file method, so file and
                        // folder failures show the same text in the log.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorFromBuildingQueryFile, exp.Message);
                    }
                }
            }
            catch (Exception exp)
            {
                // Keeps folder table build failures from reaching the caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorFromApplyingMetadaConditionForFile, exp.Message);
            }
        }
        #endregion

        #region PrepareMetadataRule

        /// <summary>
        /// Prepare the Metadata rule temp Table.
        /// </summary>
        private void PrepareMetadataRule(MetadataObject ofile
            , string sourcefilePath
            )
        {
            // Initial values only; each branch that uses these dates overwrites them first.
            DateTime changedOn = DateTime.Now;
            DateTime modifiedDate = DateTime.Now;
            MetadataObject mdObj = ofile;
            string sourceFilePath = sourcefilePath;
            try
            {
                // Reset for every item, then set again only if the query holds one of the four
                // last-import placeholders.
                _isQualifiedForLastImport = false;
                if (_fileMetadataRuleTable != null)
                {
                    // Removes only the rows; the columns built by
                    // PrepareFileMetadataRuleTableStructure stay.
                    _fileMetadataRuleTable.Rows.Clear();
                }
                // Works on a copy of the file query, so the stored query keeps its placeholders
                // for the next item. If _fileImportConditionQuery is null this throws, and the
                // catch leaves _queryString as it was.
                _queryString = _fileImportConditionQuery.ToString();
                // Each of the four placeholder checks below runs in order on the string as already
                // rewritten by the checks before it.
                if (_queryString.Contains(Constants.ChangedOnLastImport))
                {
                    _isQualifiedForLastImport = true;
                    if (mdObj.IsSharePointMetadataObject()) // SharePoint doucemnt
                    {
                        // The UTC last-modified value is turned to text and parsed back in the
                        // current culture; AssumeUniversal with AdjustToUniversal keeps the result
                        // as UTC.
                        if (!DateTime.TryParse(mdObj.LastModifiedDateInUTC().ToString(), CultureInfo.CurrentCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out modifiedDate))
                        {
                            // Log meassge.
                            modifiedDate = DateTime.UtcNow;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorFromApplyingMetadataCondition, Constants.ErrorLastModifiedDateFormat, mdObj.SourcePath());
                        }
                        // The parsed or fallback time is shifted one second later before it goes
                        // into the condition.
                        modifiedDate = modifiedDate.AddSeconds(1);
                    }
                    else
                    {
                        // Items that are not SharePoint metadata objects get DateTime.MinValue,
                        // the earliest possible date.
                        modifiedDate = DateTime.MinValue;
                    }
                    // Inserted as a quoted value formatted with the CAML date-time pattern plus
                    // the time-zone suffix.
                    _queryString = _queryString.Replace(Constants.ChangedOnLastImport, Constants.SingleQuote + modifiedDate.ToString(Constants.DateTimeFormatCAML) + Constants.DateTimeZone);
                }

                if (_queryString.Contains(Constants.ChangedModifiedOnLastImport))
                {
                    _isQualifiedForLastImport = true;
                    // Reset the status every file
                    mdObj.ResetStatus();

                    String modificationConditionString;
                    if (mdObj.IsSharePointMetadataObject()) // SharePoint doucemnt
                    {
                        // The imported-items lookup uses the source path together with the file
                        // path as its key. Column 2 of the found row (the imported date) gives the stored value as
                        // text.
                        DataRow drow = _tableImportedItems.Rows.Find(new object[] { mdObj.SourcePath(), sourceFilePath });
                        if (drow != null)
                        {
                            // Column index 2 of the imported-items row is used as text as it
                            // stands, without the CAML date format.
                            modificationConditionString = drow[2].ToString();
                        }
                        else
                        {
                            modifiedDate = DateTime.MinValue;
                            // With no stored row the placeholder gets DateTime.MinValue in the
                            // current culture's default text form, not the CAML format.
                            modificationConditionString = modifiedDate.ToString();
                        }
                    }
                    else
                    {
                        modifiedDate = DateTime.MinValue;
                        modificationConditionString = modifiedDate.ToString();
                    }
                    // Replaces every occurrence of this placeholder with the quoted text and the
                    // time-zone suffix.
                    _queryString = _queryString.Replace(Constants.ChangedModifiedOnLastImport, Constants.SingleQuote + modificationConditionString + Constants.DateTimeZone);
                }

                if (_queryString.Contains(Constants.ChangedOnLastModifiedDate))
                {
                    _isQualifiedForLastImport = true;
                    if (mdObj.IsSharePointMetadataObject()) // SharePoint doucemnt
                    {
                        // Like the last-import parse above, this parse uses the current culture
                        // the date text is written in.
                        if (!DateTime.TryParse(mdObj.LastModifiedDate().ToString(), CultureInfo.CurrentCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out changedOn))
                        {
                            // Log meassge.
                            changedOn = DateTime.UtcNow;
                            // On a parse failure the current UTC time is used and an informational
                            // entry is logged with the item's source path.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorFromApplyingMetadataCondition, Constants.InformationUsingLastModifiedDateForChangedOn, mdObj.SourcePath());
                        }
                        // Shifted one second later, as in the last-import branch.
                        changedOn = changedOn.AddSeconds(1);
                    }
                    else
                    {
                        // Non-SharePoint items again get the earliest possible date.
                        changedOn = DateTime.MinValue;
                    }
                    // Unlike the last-import branch, this one starts the value with the CAML
                    // changed-condition prefix and not a single quote.
                    _queryString = _queryString.Replace(Constants.ChangedOnLastModifiedDate, Constants.CamlChangedCondition + changedOn.ToString(Constants.DateTimeFormatCAML) + Constants.DateTimeZone);
                }
                if (_queryString.Contains(Constants.ChangedModifiedOnLastModifiedDate))
                {
                    _isQualifiedForLastImport = true;
                    String modificationConditionString;
                    if (mdObj.IsSharePointMetadataObject()) // SharePoint doucemnt
                    {
                        // Same lookup as the modified-on-last-import branch, by source path and
                        // file path; Rows.Find needs a two-column primary key on
                        // _tableImportedItems.
                        DataRow drow = _tableImportedItems.Rows.Find(new object[] { mdObj.SourcePath(), sourceFilePath });
                        if (drow != null)
                        {
                            // The stored imported value is used as its own text, as in the branch
                            // above.
                            modificationConditionString = drow[2].ToString();
                        }
                        else
                        {
                            // No stored row: the earliest possible date in default text form
                            // stands in.
                            changedOn = DateTime.MinValue;
                            modificationConditionString = changedOn.ToString();
                        }
                    }
                    else
                    {
                        changedOn = DateTime.MinValue;
                        modificationConditionString = changedOn.ToString();
                    }
                    // Uses the changed-condition prefix and time-zone suffix around the chosen
                    // text.
                    _queryString = _queryString.Replace(Constants.ChangedModifiedOnLastModifiedDate, Constants.CamlChangedCondition + modificationConditionString + Constants.DateTimeZone);
                }

            }
            catch (Exception exp)
            {
                // Any failure here is logged, and _queryString keeps the placeholders replaced so
                // far.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ModuleName, Constants.ErrorFromApplyingMetadataCondition, exp.Message);
            }
        }
        #endregion
        #endregion
    }
}
