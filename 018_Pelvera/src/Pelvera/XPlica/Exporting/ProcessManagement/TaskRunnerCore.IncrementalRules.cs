/*
 * Builds the incremental-migration filter for each file, list item or folder before it is
 * exported, by turning the task's incremental settings and the entity's recorded dates into a
 * query condition string. Each of the three PrepareMetadataRule overloads first clears the rule
 * state left by the previous entity, then fills _itemLastQualifiedQueryString or
 * _folderLastQualifiedQueryString and sets _isQualifiedForLastImport to show whether an
 * incremental condition was applied. The file and item overloads also rewrite the shared
 * _taskSettings options for existing targets, so the settings in force depend on the entity most
 * recently prepared. SinceLastMigration and the folder modified-date rules look up the entity's
 * previous import in _tableImportedItems. Any exception is logged and swallowed, so callers always
 * continue with whatever state was reached.
 */
using System;
using System.Data;
using Pelvera.Common;
using Pelvera.DMS;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.File;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Security;
using Pelvera.Windows.Application.Taskbar;
using Pelvera.SharePoint.Remoting.LisitngManagement;
using Pelvera.XPlica.Exporting.DAL;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.Windows.Application.Text;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Private Methods

        /// <summary>
        /// Prepares the filter for one file: the query text comes from SinceUpdate,
        /// SinceLastMigration or Changed mode, and the existing-file option is switched between
        /// CreateNewVersion and Overwrite from the file's MigrationStatus; it must run before the
        /// per-file query string is read.
        /// </summary>
        private void PrepareMetadataRule(FileEntity file)
        {
            try
            {
                // Cleared first so that a mode matching none of the branches below leaves the file
                // unqualified rather than keeping the previous entity's flag.
                _isQualifiedForLastImport = false;

                // DataRow.Delete removes a row that was only added or marks an existing one as
                // deleted; the field is then nulled so no later call deletes the same row twice.
                if (_metadataRuleRow != null)
                {
                    _metadataRuleRow.Delete();
                    _metadataRuleRow = null;
                }

                if (_metadataRuleTable != null)
                {
                    // Clears every remaining rule row, so rules prepared for an earlier entity
                    // never reach this one.
                    _metadataRuleTable.Rows.Clear();
                }

                // Default condition used when no incremental mode applies; every mode branch below
                // overwrites it.
                _itemLastQualifiedQueryString = _itemConditionQuery.ToString();

                // SinceUpdate filters on the file's own FromDate rather than on the imported-items
                // table, and it is the only mode that sets _isSinceLastUpdateUsed, which is never
                // cleared here.
                if (_taskSettings.IncrementalMode == IncrementalModes.SinceUpdate)
                {
                    _isQualifiedForLastImport = true;
                    _isSinceLastUpdateUsed = true;

                    DateTime itemFromDate;

                    // The lower bound starts one second after the recorded FromDate, so a FromDate
                    // of 10:00:00 gives a condition starting at 10:00:01.
                    if (file.FromDateStatus)
                    {
                        DateTime dtfromdt = file.FromDate;
                        itemFromDate = dtfromdt.AddSeconds(1);
                    }
                    else
                    {
                        // Without a recorded date the bound falls back to DateTime.MinValue, which
                        // lets the condition cover the whole history.
                        itemFromDate = DateTime.MinValue;
                    }

                    // A file the status marks as Created or Equal gets a new version on the
                    // target; any other status overwrites the existing file. This writes to the
                    // shared task settings, so the choice carries over until the next entity is
                    // prepared.
                    if (file.MigrationStatus.Created == true || file.MigrationStatus.Equal == true)
                    {
                        _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.CreateNewVersion;
                    }
                    else
                    {
                        _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.Overwrite;
                    }

                    // The date is formatted with Constants.SPQueryDateTimeFormat and wrapped
                    // between the two ModifiedOn constants to form the whole condition.
                    _itemLastQualifiedQueryString = Constants.ModifiedOnCondition + itemFromDate.ToString(Constants.SPQueryDateTimeFormat) + Constants.ModifiedOnEndCondition;

                }
                else if (_taskSettings.IncrementalMode == IncrementalModes.SinceLastMigration)
                {
                    // SinceLastMigration takes its start date and version from the row this file
                    // left in _tableImportedItems on an earlier run.
                    _isQualifiedForLastImport = true;

                    DataRow[] tempRows = null;
                    String itemFromDate;
                    String migratedVersion = String.Empty;

                    // The option is chosen from MigrationStatus before ResetStatus is called
                    // below, so it reflects the status as it stood when this method was entered.
                    if (file.MigrationStatus.Created == true || file.MigrationStatus.Equal == true)
                    {
                        _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.CreateNewVersion;
                    }
                    else
                    {
                        _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.Overwrite;
                    }

                    // Runs before FromDateStatus is read, so the check below sees the entity as it
                    // is after the reset.
                    file.ResetStatus();

                    if (file.FromDateStatus)
                    {
                        // Looks up the earlier import by ItemID, with the id passed through
                        // StringFormat.Quotes to form the DataTable filter expression.
                        tempRows = _tableImportedItems.Select("ItemID = " + StringFormat.Quotes(file.ItemID));
                        // Only a single match is used; zero rows or duplicate rows for the same
                        // ItemID both fall through to the DateTime.MinValue start.
                        if (tempRows != null && tempRows.Length == 1)
                        {
                            object[] values;
                            DataRow row = tempRows[0];
                            values = row.ItemArray;
                            // The row is read by position: the second column holds the last
                            // migrated date as text and the fourth holds the migrated version.
                            itemFromDate = values[1].ToString();
                            migratedVersion = values[3].ToString();
                            _versionFromItemsMigrated = migratedVersion;
                            // The return value is ignored; when the text does not parse, TryParse
                            // sets _itemAuditDate to DateTime.MinValue.
                            DateTime.TryParse(itemFromDate, out _itemAuditDate);
                        }
                        else
                        {
                            // DateTime.MinValue.ToString() uses the current culture, so the text
                            // placed in the condition depends on the machine's date settings.
                            itemFromDate = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        itemFromDate = DateTime.MinValue.ToString();
                    }

                    // The field takes this entity's version, empty when it has no matching row, so
                    // a version read for an earlier entity never applies.
                    _versionFromItemsMigrated = migratedVersion;
                    // With a recorded version the condition carries that version after
                    // ModifiedOnEndConditionForAudit; otherwise the
                    // ModifiedOnEndConditionForAudit1 ending is used with no version.
                    if (!String.IsNullOrEmpty(_versionFromItemsMigrated))
                    {
                        _itemLastQualifiedQueryString = Constants.ModifiedOnCondition + itemFromDate + Constants.ModifiedOnEndConditionForAudit + _versionFromItemsMigrated;
                    }
                    else
                    {
                        _itemLastQualifiedQueryString = Constants.ModifiedOnCondition + itemFromDate + Constants.ModifiedOnEndConditionForAudit1;
                    }
                }
                else if (_taskSettings.IncrementalMode == IncrementalModes.Changed)
                {
                    // The Changed mode picks the same version-or-overwrite option from
                    // MigrationStatus as the other two modes.
                    if (file.MigrationStatus.Created == true || file.MigrationStatus.Equal == true)
                    {
                        _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.CreateNewVersion;
                    }
                    else
                    {
                        _taskSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.Overwrite;
                    }

                    _isQualifiedForLastImport = true;

                    DateTime lastFromDate, lastToDate;
                    String lastConditionString = String.Empty;
                    // Each ChangedType branch fills a template constant by replacing its
                    // placeholder with a date-range text built from StartModifiedOnDateCondition,
                    // this end condition and the AndLastModifiedOnDateCondition pair.
                    String ModifiedOnEndCondition = Constants.ModifiedOnEndCondition;
                    String ModifiedValue = "";

                    // ChangedTypes.Today is compared here by its integer value and takes this
                    // branch, whose range comes from PrepareDateRange with WithinThisWeek and
                    // whose placeholder is Constants.LastModifiedOnValueCondition.
                    if ((int)_taskSettings.ChangedType == (int)ChangedTypes.Today)
                    {
                        ModifiedValue = Constants.TodayValue;
                        PrepareDateRange(DateRangeEnum.WithinThisWeek, out lastFromDate, out lastToDate);

                        // Dates are written with ToShortDateString, so the range text follows the
                        // current culture's short date pattern rather than SPQueryDateTimeFormat.
                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(Constants.LastModifiedOnValueCondition, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.ThisMonth)
                    {
                        ModifiedValue = Constants.ThisMonthValue;
                        PrepareDateRange(DateRangeEnum.WithinThisMonth, out lastFromDate, out lastToDate);

                        var tempString = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        // ThisMonth, LastWeek, LastMonth and the other placeholders below are
                        // members of this class, not of Constants, and the ranges come from the
                        // matching DateRangeEnum values.
                        lastConditionString = ModifiedValue.Replace(ThisMonth, tempString);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.LastWeek)
                    {
                        ModifiedValue = Constants.LastWeekValue;
                        PrepareDateRange(DateRangeEnum.WithinLastWeek, out lastFromDate, out lastToDate);

                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(LastWeek, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.LastMonth)
                    {
                        ModifiedValue = Constants.LastMonthValue;
                        PrepareDateRange(DateRangeEnum.WithinLastMonth, out lastFromDate, out lastToDate);

                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(LastMonth, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.Today)
                    {
                        ModifiedValue = Constants.TodayValue;
                        PrepareDateRange(DateRangeEnum.ChangedOnToday, out lastFromDate, out lastToDate);

                        // The single-day templates put only lastToDate into the text; the from
                        // date that PrepareDateRange returns is not used.
                        var temp = Constants.StartModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(Today, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.Yesterday)
                    {
                        ModifiedValue = Constants.YesterdayValue;
                        PrepareDateRange(DateRangeEnum.ChangedOnYesterday, out lastFromDate, out lastToDate);

                        var temp = Constants.StartModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(Yesterday, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.Last7days)
                    {
                        ModifiedValue = Constants.LastOneWeekValue;
                        PrepareDateRange(DateRangeEnum.LastOneWeek, out lastFromDate, out lastToDate);

                        // The rolling seven- and fourteen-day ranges use the same from-and-to
                        // layout as the calendar ranges above.
                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition
                        + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(LastOneWeek, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.Last14days)
                    {
                        ModifiedValue = Constants.LastTwoWeekValue;
                        PrepareDateRange(DateRangeEnum.LastTwoWeek, out lastFromDate, out lastToDate);

                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition
                        + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(LastTwoWeek, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.LastNDays)
                    {
                        // Both bounds start at DateTime.MinValue so the condition can still be
                        // built if the block below throws.
                        lastToDate = DateTime.MinValue;
                        lastFromDate = DateTime.MinValue;

                        try
                        {
                            lastToDate = DateTime.Today.Date;
                            int noOfDays;
                            // An NDays value that does not parse leaves noOfDays at 0, so the
                            // range runs from today to today; "5" gives a start five days before
                            // today, and "-3" gives a start three days after it.
                            Int32.TryParse(_taskSettings.NDays, out noOfDays);
                            lastFromDate = DateTime.Today.Date.AddDays((noOfDays * -1));
                        }
                        catch (Exception ex)
                        {
                            // Only the message is logged; the code continues with whatever bounds
                            // were set before the failure.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.LogFileDirectory, "TaskRunnerCore.PrepareMetadataRule(FileEntity) 3", ex.Message);
                        }

                        ModifiedValue = Constants.LastNDaysValue;
                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(LastNDays, temp);
                    }

                    // If ChangedType matches none of the branches, lastConditionString is still
                    // empty and replaces the default condition taken from _itemConditionQuery.
                    _itemLastQualifiedQueryString = lastConditionString;
                }
            }
            catch (Exception ex)
            {
                // Exceptions stop here: fields set before the failing step keep their new values,
                // while later fields keep what the previous call left.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.LogFileDirectory, "TaskRunnerCore.PrepareMetadataRule(FileEntity)", ex.Message);
            }
        }

        /// <summary>
        /// Prepares the filter for one list item using the same three incremental modes as the file
        /// overload, but it also sets ItemAction to Update and chooses the existing-item option in
        /// ItemOptions instead of FileOptions.
        /// </summary>
        private void PrepareMetadataRule(ItemEntity item)
        {
            try
            {
                // Reset so that an item under a mode with no branch below ends up unqualified.
                _isQualifiedForLastImport = false;

                // Drops the single rule row left from the previous entity before the table is
                // emptied.
                if (_metadataRuleRow != null)
                {
                    _metadataRuleRow.Delete();
                    _metadataRuleRow = null;
                }

                if (_metadataRuleTable != null)
                {
                    _metadataRuleTable.Rows.Clear();
                }

                // Default item condition, kept only when IncrementalMode is none of the three
                // handled modes.
                _itemLastQualifiedQueryString = _itemConditionQuery.ToString();


                // SinceUpdate filters on the item's own FromDate and marks the task as having used
                // this mode.
                if (_taskSettings.IncrementalMode == IncrementalModes.SinceUpdate)
                {
                    _isQualifiedForLastImport = true;
                    _isSinceLastUpdateUsed = true;

                    DateTime itemFromDate;

                    // One second is added to the recorded date, so 08:15:30 becomes 08:15:31;
                    // without a recorded date the bound is DateTime.MinValue.
                    if (item.FromDateStatus)
                    {
                        DateTime dtfromdt = item.FromDate;
                        itemFromDate = dtfromdt.AddSeconds(1);
                    }
                    else
                    {
                        itemFromDate = DateTime.MinValue;
                    }

                    // Both outcomes set ItemAction to Update; only the existing-item option
                    // differs, with CreateNewVersion for Created or Equal status and Overwrite
                    // otherwise.
                    if (item.MigrationStatus.Created == true || item.MigrationStatus.Equal == true)
                    {
                        _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Update;
                        _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.CreateNewVersion;
                    }
                    else
                    {
                        _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Update;
                        _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Overwrite;
                    }

                    // The condition is the formatted start date placed between the ModifiedOn
                    // begin and end constants.
                    _itemLastQualifiedQueryString = Constants.ModifiedOnCondition + itemFromDate.ToString(Constants.SPQueryDateTimeFormat) + Constants.ModifiedOnEndCondition;

                }
                else if (_taskSettings.IncrementalMode == IncrementalModes.SinceLastMigration)
                {
                    _isQualifiedForLastImport = true;

                    DataRow[] tempRows = null;
                    String itemFromDate;
                    String migratedVersion = String.Empty;

                    // Reads MigrationStatus before ResetStatus below, so the option reflects the
                    // item's status on entry.
                    if (item.MigrationStatus.Created == true || item.MigrationStatus.Equal == true)
                    {
                        _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Update;
                        _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.CreateNewVersion;
                    }
                    else
                    {
                        _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Update;
                        _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Overwrite;
                    }

                    // Called before FromDateStatus is checked, so that check sees the post-reset
                    // state.
                    item.ResetStatus();

                    if (item.FromDateStatus)
                    {
                        // Filters the imported-items table by the quoted ItemID; an item never
                        // imported before gives no row and falls back to DateTime.MinValue.
                        tempRows = _tableImportedItems.Select("ItemID = " + StringFormat.Quotes(item.ItemID));
                        if (tempRows != null && tempRows.Length == 1)
                        {
                            object[] values;
                            DataRow row = tempRows[0];
                            values = row.ItemArray;
                            // Column two is the last migrated date text and column four the
                            // version recorded for that run.
                            itemFromDate = values[1].ToString();
                            migratedVersion = values[3].ToString();
                            _versionFromItemsMigrated = migratedVersion;
                            // A date text that does not parse leaves _itemAuditDate at
                            // DateTime.MinValue.
                            DateTime.TryParse(itemFromDate, out _itemAuditDate);
                        }
                        else
                        {
                            itemFromDate = DateTime.MinValue.ToString();
                        }
                    }
                    else
                    {
                        itemFromDate = DateTime.MinValue.ToString();
                    }

                    // The field takes this item's version, empty when it has no matching row, so a
                    // version read for an earlier item never applies.
                    _versionFromItemsMigrated = migratedVersion;
                    // A non-empty recorded version is appended after
                    // ModifiedOnEndConditionForAudit; an empty one selects the
                    // ModifiedOnEndConditionForAudit1 ending.
                    if (!String.IsNullOrEmpty(_versionFromItemsMigrated))
                    {
                        _itemLastQualifiedQueryString = Constants.ModifiedOnCondition + itemFromDate + Constants.ModifiedOnEndConditionForAudit + _versionFromItemsMigrated;
                    }
                    else
                    {
                        _itemLastQualifiedQueryString = Constants.ModifiedOnCondition + itemFromDate + Constants.ModifiedOnEndConditionForAudit1;
                    }
                }
                else if (_taskSettings.IncrementalMode == IncrementalModes.Changed)
                {
                    // The item's Changed mode sets the qualification flag before the option,
                    // reversing the file overload's order, which makes no difference because
                    // neither step reads the other.
                    _isQualifiedForLastImport = true;

                    DateTime lastFromDate, lastToDate;
                    String lastConditionString = String.Empty;
                    String ModifiedOnEndCondition = Constants.ModifiedOnEndCondition;
                    String ModifiedValue = "";

                    // Same version-or-overwrite choice as the other modes, always with ItemAction
                    // set to Update.
                    if (item.MigrationStatus.Created == true || item.MigrationStatus.Equal == true)
                    {
                        _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Update;
                        _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.CreateNewVersion;
                    }
                    else
                    {
                        _taskSettings.ItemOptions.ItemAction = ItemActionOptions.Update;
                        _taskSettings.ItemOptions.Option = ItemOptions.ExistingItemSettingsOptions.Overwrite;
                    }

                    // ChangedTypes.Today, compared as an integer, is routed to the WithinThisWeek
                    // range and the LastModifiedOnValueCondition placeholder.
                    if ((int)_taskSettings.ChangedType == (int)ChangedTypes.Today)
                    {
                        ModifiedValue = Constants.TodayValue;
                        PrepareDateRange(DateRangeEnum.WithinThisWeek, out lastFromDate, out lastToDate);

                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(Constants.LastModifiedOnValueCondition, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.ThisMonth)
                    {
                        ModifiedValue = Constants.ThisMonthValue;
                        PrepareDateRange(DateRangeEnum.WithinThisMonth, out lastFromDate, out lastToDate);

                        var tempString = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(ThisMonth, tempString);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.LastWeek)
                    {
                        ModifiedValue = Constants.LastWeekValue;
                        PrepareDateRange(DateRangeEnum.WithinLastWeek, out lastFromDate, out lastToDate);

                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(LastWeek, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.LastMonth)
                    {
                        ModifiedValue = Constants.LastMonthValue;
                        PrepareDateRange(DateRangeEnum.WithinLastMonth, out lastFromDate, out lastToDate);

                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(LastMonth, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.Today)
                    {
                        ModifiedValue = Constants.TodayValue;
                        PrepareDateRange(DateRangeEnum.ChangedOnToday, out lastFromDate, out lastToDate);

                        // Only the end date goes into the single-day text; lastFromDate is filled
                        // but not used.
                        var temp = Constants.StartModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(Today, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.Yesterday)
                    {
                        ModifiedValue = Constants.YesterdayValue;
                        PrepareDateRange(DateRangeEnum.ChangedOnYesterday, out lastFromDate, out lastToDate);

                        var temp = Constants.StartModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(Yesterday, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.Last7days)
                    {
                        ModifiedValue = Constants.LastOneWeekValue;
                        PrepareDateRange(DateRangeEnum.LastOneWeek, out lastFromDate, out lastToDate);

                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition
                       + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(LastOneWeek, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.Last14days)
                    {
                        ModifiedValue = Constants.LastTwoWeekValue;
                        PrepareDateRange(DateRangeEnum.LastTwoWeek, out lastFromDate, out lastToDate);

                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition
                       + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(LastTwoWeek, temp);
                    }
                    else if (_taskSettings.ChangedType == ChangedTypes.LastNDays)
                    {
                        // Start values that remain in the condition if computing the dates throws.
                        lastToDate = DateTime.MinValue;
                        lastFromDate = DateTime.MinValue;

                        try
                        {
                            lastToDate = DateTime.Today.Date;
                            int noOfDays;
                            // Text that is not a number counts as 0 days, so "abc" gives a range
                            // from today to today.
                            Int32.TryParse(_taskSettings.NDays, out noOfDays);
                            lastFromDate = DateTime.Today.Date.AddDays((noOfDays * -1));
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.LogFileDirectory, "TaskRunnerCore.PrepareMetadataRule(FileEntity) 3", ex.Message);
                        }

                        ModifiedValue = Constants.LastNDaysValue;
                        var temp = Constants.StartModifiedOnDateCondition + lastFromDate.ToShortDateString() + Constants.EndModifiedOnDateCondition + ModifiedOnEndCondition + Constants.AndLastModifiedOnDateCondition + lastToDate.ToShortDateString() + Constants.EndLastModifiedOnDateCondition;
                        lastConditionString = ModifiedValue.Replace(LastNDays, temp);
                    }

                    // Empty when ChangedType matched no branch, which replaces the default item
                    // condition with an empty string.
                    _itemLastQualifiedQueryString = lastConditionString;
                }
            }
            catch (Exception ex)
            {
                // The error is logged by message only and the method returns normally with the
                // fields as far as they got.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.LogFileDirectory, "TaskRunnerCore.PrepareMetadataRule(item)", ex.Message);
            }
        }

        /// <summary>
        /// Prepares the folder filter by rewriting placeholders in the folder condition query: four
        /// independent checks run in order on the same string, so one query can carry several date
        /// rules, and each check that matches marks the folder as qualified.
        /// </summary>
        private void PrepareMetadataRule(FolderEntity folder)
        {
            try
            {
                // Reset so a folder whose query has no date placeholder ends up unqualified.
                _isQualifiedForLastImport = false;

                // Removes the previous rule row and then empties the table before the new folder's
                // rule is built.
                if (_metadataRuleRow != null)
                {
                    _metadataRuleRow.Delete();
                    _metadataRuleRow = null;
                }

                if (_metadataRuleTable != null)
                {
                    _metadataRuleTable.Rows.Clear();
                }

                // Working copy of the folder condition that each placeholder replacement below
                // edits in turn.
                _folderLastQualifiedQueryString = _folderConditionQuery.ToString();

                // The presence test looks for MyFolderCreatedDate, while the text substituted is
                // Constants.CreatedValue.
                if (_folderLastQualifiedQueryString.Contains(Constants.MyFolderCreatedDate))
                {
                    _isQualifiedForLastImport = true;

                    DateTime folderFromDate;
                    if (folder.FromDateStatus)
                    {
                        // Starts one second after the folder's FromDate, so 12:00:00 becomes
                        // 12:00:01; without a recorded date the start is DateTime.MinValue.
                        folderFromDate = folder.FromDate.AddSeconds(1);
                    }
                    else
                    {
                        folderFromDate = DateTime.MinValue;
                    }
                    // The date is formatted with SPQueryDateTimeFormat and wrapped in the
                    // ModifiedOn begin and end constants.
                    _folderLastQualifiedQueryString = _folderLastQualifiedQueryString.Replace(Constants.CreatedValue, Constants.ModifiedOnCondition + folderFromDate.ToString(Constants.SPQueryDateTimeFormat) + Constants.ModifiedOnEndCondition);
                }

                // The last-modified rule reads its start from the folder's earlier import row
                // instead of from the folder entity.
                if (_folderLastQualifiedQueryString.Contains(Constants.MyFolderLastModifiedDate))
                {
                    DataRow[] tempRows = null;
                    DateTime folderFromDate;
                    String folderFromDateString;
                    _isQualifiedForLastImport = true;

                    if (folder.FromDateStatus)
                    {
                        // Looks up the folder by quoted ItemID; only exactly one matching row
                        // supplies a date.
                        tempRows = _tableImportedItems.Select("ItemID = " + StringFormat.Quotes(folder.ItemID));
                        if (tempRows != null && tempRows.Length == 1)
                        {
                            object[] values;
                            DataRow row = tempRows[0];
                            values = row.ItemArray;
                            // The stored text from column two goes into the condition as it is,
                            // without being parsed or reformatted.
                            folderFromDateString = values[1].ToString();
                        }
                        else
                        {
                            // No row or several rows fall back to DateTime.MinValue written in the
                            // current culture's format.
                            folderFromDate = DateTime.MinValue;
                            folderFromDateString = folderFromDate.ToString();
                        }
                    }
                    else
                    {
                        folderFromDate = DateTime.MinValue;
                        folderFromDateString = folderFromDate.ToString();
                    }

                    // Replaces Constants.ModifiedValue with the finished condition.
                    _folderLastQualifiedQueryString = _folderLastQualifiedQueryString.Replace(Constants.ModifiedValue, Constants.ModifiedOnCondition + folderFromDateString + Constants.ModifiedOnEndCondition);
                }

                // The up-to-now created rule builds its bound from FromDateUptoNow rather than
                // FromDate.
                if (_folderLastQualifiedQueryString.Contains(Constants.MyFolderCreatedDateUptoNow))
                {
                    _isQualifiedForLastImport = true;

                    DateTime folderToDate;

                    if (folder.FromDateStatus)
                    {
                        // One second is added, so 18:30:00 becomes 18:30:01; without a recorded
                        // date the bound is DateTime.MinValue.
                        folderToDate = folder.FromDateUptoNow.AddSeconds(1);
                    }
                    else
                    {
                        folderToDate = DateTime.MinValue;
                    }
                    // Uses the UptoNowCreatedCondition opening with the ModifiedOn end constant
                    // and SPQueryDateTimeFormat.
                    _folderLastQualifiedQueryString = _folderLastQualifiedQueryString.Replace(Constants.CreatedDateUptoNowCondition, Constants.UptoNowCreatedCondition + folderToDate.ToString(Constants.SPQueryDateTimeFormat) + Constants.ModifiedOnEndCondition);
                }

                // Works like the last-modified rule above, taking the start text from the folder's
                // single import row.
                if (_folderLastQualifiedQueryString.Contains(Constants.MyFolderLastModifiedDateUptoNow))
                {
                    DataRow[] tempRows = null;
                    DateTime folderFromDate;
                    String folderFromDateString;
                    _isQualifiedForLastImport = true;

                    if (folder.FromDateStatus)
                    {
                        // Zero or duplicate rows for this ItemID fall back to the MinValue text
                        // below.
                        tempRows = _tableImportedItems.Select("ItemID = " + StringFormat.Quotes(folder.ItemID));
                        if (tempRows != null && tempRows.Length == 1)
                        {
                            object[] values;
                            DataRow row = tempRows[0];
                            values = row.ItemArray;
                            folderFromDateString = values[1].ToString();
                        }
                        else
                        {
                            folderFromDate = DateTime.MinValue;
                            folderFromDateString = folderFromDate.ToString();
                        }
                    }
                    else
                    {
                        folderFromDate = DateTime.MinValue;
                        folderFromDateString = folderFromDate.ToString();
                    }

                    // The stored date text is inserted as it is between UptoNowCreatedCondition
                    // and ModifiedOnEndCondition in place of ModifiedDateUptoNowCondition.
                    _folderLastQualifiedQueryString = _folderLastQualifiedQueryString.Replace(Constants.ModifiedDateUptoNowCondition, Constants.UptoNowCreatedCondition + folderFromDateString + Constants.ModifiedOnEndCondition);
                }
            }
            catch (Exception ex)
            {
                // The message is logged and the folder query keeps whatever replacements were made
                // before the failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.LogFileDirectory, "TaskRunnerCore.PrepareMetadataRule(folder)", ex.Message);
            }
        }

        #endregion Private Methods
    }
}
