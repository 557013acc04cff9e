/*
 * Decides whether a list, web, folder or item should be migrated by loading its properties into
 * instance fields, writing them into a single-row DataTable and running the configured rule as a
 * DataTable.Select filter on that row. Every ShouldMigrate method follows the same order: load the
 * item's state, apply tokens and copy the matched row, write the fixed export columns and the
 * mapped metadata columns, then call EvaluateMetadataRule. The rule settings then turn the
 * Satisfied or NotSatisfied outcome into a migrate decision. The file also computes calendar date
 * ranges relative to today, keeps a key/value table of rule records, and resets the rule and item
 * state fields.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Resources;
using System.Security.Principal;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Windows.Forms;
using ExportModel;
using Logging;
using SheetReading;
using Pelvera.Windows.Application;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.ProcessManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Client;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region Process Rules

        #region Items

        /// <summary>
        /// Writes the item's mapped metadata into currentRow, one column per field mapping, named
        /// by the mapping's attribute name plus DataRowKeySuffix. Each value is converted by its
        /// field type, and empty values become DBNull. Nothing happens unless isRowFillEnabled is
        /// set and exportTable exists. ShouldMigrateExportItem calls this after WriteExportRow, so
        /// these columns are written after the fixed export columns.
        /// </summary>
        private void FillRowFromItem(FileItem m)
        {
            // These locals are declared outside the loops so the catch blocks can log the last raw
            // value and internal name that were handled.
            DateTime dt = DateTime.MinValue;
            string strVal = string.Empty;
            string strMigratedVal = string.Empty;
            string strError = string.Empty;

            //Get values for all the mapped columns
            if (isRowFillEnabled)
            {
                // The outer catch only sees failures outside the per-field try, such as
                // enumerating the configuration collections. A field that fails to parse is logged
                // below and skipped, and the loop moves on to the next mapping.
                try
                {
                    if (exportTable != null)
                    {
                        // A new row is created from exportTable but not added to it here;
                        // EvaluateMetadataRule adds it. Callers set currentRow back to null
                        // afterwards, so each item starts with a fresh row.
                        if (currentRow == null)
                        {
                            currentRow = exportTable.NewRow();
                        }

                        foreach (FieldNameCollection objFieldNameCollection in ExportConfig.FieldNameCollection)
                        {
                            foreach (ColumnDefinition objFieldMap in FieldMappingSource.GetFieldMappingCollection())
                            {
                                try
                                {
                                    // The mapping whose attribute name equals the list item
                                    // version key gets no column value from this method.
                                    if (objFieldMap.SPORAttributeName != Strings.ListItemVersionKey())
                                    {
                                        strVal = objFieldMap.SPORAttributeName;
                                        strMigratedVal = objFieldMap.InternalName;

                                        // strError holds the raw metadata value as text, despite
                                        // its name. Convert.ToString turns a null object into an
                                        // empty string, so the IsNullOrEmpty checks below also
                                        // cover missing metadata.
                                        strError = Convert.ToString(m.Metadata[strVal]);

                                        if (objFieldMap.InternalFieldType == Strings.DateTimeFieldType())
                                        {
                                            // The text is read as UTC with the invariant culture.
                                            // If it cannot be parsed, the column gets DBNull
                                            // instead of throwing.
                                            if (DateTime.TryParse(strError, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dt))
                                            {
                                                // The site offset in minutes is subtracted before
                                                // only the date part is kept, so the offset can
                                                // change the day. For example, 01:30 UTC with an
                                                // offset of 120 becomes 23:30 on the previous day,
                                                // and the short date of that previous day is stored
                                                // in the current culture's format.
                                                currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = dt.AddMinutes(-SiteSettings.TimeOffset).ToShortDateString();
                                            }
                                            else
                                            {
                                                currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (objFieldMap.InternalFieldType == Strings.CurrencyFieldType())
                                        {
                                            // Currency and number values are parsed with the
                                            // invariant culture, so "1234.5" works but "1.234,5"
                                            // throws. The per-field catch then logs the error and
                                            // leaves the column unset.
                                            if (!string.IsNullOrEmpty(strError))
                                            {
                                                currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = Convert.ToDouble(Double.Parse(m.Metadata[objFieldMap.SPORAttributeName].ToString(), CultureInfo.InvariantCulture));
                                            }
                                            else
                                            {
                                                currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (objFieldMap.InternalFieldType == Strings.NumberFieldType())
                                        {
                                            if (!string.IsNullOrEmpty(strError))
                                            {
                                                currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = System.Double.Parse(m.Metadata[objFieldMap.SPORAttributeName].ToString(), CultureInfo.InvariantCulture);
                                            }
                                            else
                                            {
                                                currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (objFieldMap.InternalFieldType == Strings.BooleanFieldType())
                                        {
                                            if (!string.IsNullOrEmpty(strError))
                                            {
                                                // Only a value equal to FlagValue counts as set; any
                                                // other non-empty text is written as the unset text.
                                                if (strError == Strings.FlagValue())
                                                {
                                                    currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = Strings.FlagSetText();
                                                }
                                                else
                                                {
                                                    currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = Strings.FlagUnsetText();
                                                }
                                            }
                                            else
                                            {
                                                currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (objFieldMap.InternalFieldType == Strings.UserFieldType())
                                        {
                                            // A user value may arrive as "<id><separator><name>".
                                            // Only the text after the first separator is kept and
                                            // passed to the lookup by id.
                                            if (strError.Contains(Strings.LookupSeparator()))
                                            {
                                                strError = strError.Substring(strError.IndexOf(Strings.LookupSeparator()) + 1);
                                            }
                                            // The id is resolved to an account name through the
                                            // exporter. An empty result stores DBNull rather than
                                            // the raw id.
                                            strError = FieldMappingSource.Exporter.CommonGetUserAccount(strError, UserNameQueryType.ById);
                                            if (!string.IsNullOrEmpty(strError))
                                            {
                                                currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = strError;
                                            }
                                            else
                                            {
                                                currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (objFieldMap.InternalFieldType == Strings.UrlFieldType() || objFieldMap.InternalFieldType == Strings.MultilineFieldType())
                                        {
                                            if (!string.IsNullOrEmpty(strError))
                                            {
                                                // URL and multiline values are stored as XML text.
                                                // Only the node value taken from that XML goes into
                                                // the row.
                                                currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = CamlUtil.GetXMLNodeValueFromXMLString(strError);
                                            }
                                            else
                                            {
                                                currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = DBNull.Value;
                                            }
                                        }
                                        else if (m.Metadata[objFieldMap.SPORAttributeName] != null)
                                        {
                                            // All other field types are stored as the value's
                                            // ToString; a null metadata entry stores DBNull.
                                            currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = m.Metadata[objFieldMap.SPORAttributeName].ToString();
                                        }
                                        else
                                        {
                                            currentRow[objFieldMap.SPORAttributeName + Strings.DataRowKeySuffix()] = DBNull.Value;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Logs the item URL with the exception message, the raw value
                                    // and the internal name, then continues with the next mapping.
                                    ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToParseMetadataSetting(),
                                        new object[] { m.Url + Strings.LogFieldSeparator() + ex.Message, strError, strMigratedVal });
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToApplyMetadataMapping(),
                        new object[] { m.Url + Strings.LogFieldSeparator() + ex.Message, strError, strMigratedVal });
                }
            }
        }

        /// <summary>
        /// Turns a DateRangeEnum into a start and end date at midnight, both relative to
        /// DateTime.Today. Any value not handled below, and any failure inside a branch, leaves
        /// both outputs at DateTime.MinValue. ChangedOnToday and ChangedOnYesterday set only the
        /// end date.
        /// </summary>
        private void ComputeDateRange(DateRangeEnum dateRange, out DateTime startDate, out DateTime endDate)
        {
            DateTime dtStart = DateTime.MinValue, dtEnd = DateTime.MinValue;
            DateTime todaysDate;
            // Runs from the most recent Sunday through today. On a Wednesday, for example, the
            // start is three days back, and on a Sunday both dates are today.
            if (dateRange == DateRangeEnum.WithinThisWeek)
            {
                try
                {
                    todaysDate = System.DateTime.Today.Date;
                    dtEnd = todaysDate;
                    DayOfWeek dayOfWeek = todaysDate.DayOfWeek;
                    switch (dayOfWeek)
                    {
                        case DayOfWeek.Sunday:
                            dtStart = todaysDate;
                            break;
                        case DayOfWeek.Monday:
                            dtStart = todaysDate.AddDays(-1);
                            break;
                        case DayOfWeek.Tuesday:
                            dtStart = todaysDate.AddDays(-2);
                            break;
                        case DayOfWeek.Wednesday:
                            dtStart = todaysDate.AddDays(-3);
                            break;
                        case DayOfWeek.Thursday:
                            dtStart = todaysDate.AddDays(-4);
                            break;
                        case DayOfWeek.Friday:
                            dtStart = todaysDate.AddDays(-5);
                            break;
                        case DayOfWeek.Saturday:
                            dtStart = todaysDate.AddDays(-6);
                            break;
                        default:
                            // DayOfWeek only has seven named values, so this branch runs only for
                            // a value outside the enum. The start then stays at MinValue.
                            ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToProcessWeekRange(), Strings.UnusualDayOfWeek());
                            break;
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToProcessWeekRange(), ex.Message);
                }
            }
            else if (dateRange == DateRangeEnum.WithinThisMonth)
            {
                try
                {
                    dtEnd = System.DateTime.Today.Date;
                    // Steps back (Day - 1) days to the first of the month. On day 17, for example,
                    // it steps back 16 days to day 1.
                    dtStart = dtEnd.AddDays(-(dtEnd.Day - 1));
                }
                catch (Exception ex)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToProcessMonthRange(), ex.Message);
                }
            }
            else if (dateRange == DateRangeEnum.WithinLastWeek)
            {
                // These two lines are outside the try, so an exception here is not caught by the
                // last-week handler below.
                todaysDate = System.DateTime.Today.Date;
                DayOfWeek dayOfWeek = todaysDate.DayOfWeek;
                try
                {
                    // Picks the Saturday that ends the previous Sunday-to-Saturday week. On a
                    // Wednesday that is four days back; on a Saturday it is seven days back, not
                    // today.
                    switch (dayOfWeek)
                    {
                        case DayOfWeek.Sunday:
                            dtEnd = todaysDate.AddDays(-1);
                            break;
                        case DayOfWeek.Monday:
                            dtEnd = todaysDate.AddDays(-2);
                            break;
                        case DayOfWeek.Tuesday:
                            dtEnd = todaysDate.AddDays(-3);
                            break;
                        case DayOfWeek.Wednesday:
                            dtEnd = todaysDate.AddDays(-4);
                            break;
                        case DayOfWeek.Thursday:
                            dtEnd = todaysDate.AddDays(-5);
                            break;
                        case DayOfWeek.Friday:
                            dtEnd = todaysDate.AddDays(-6);
                            break;
                        case DayOfWeek.Saturday:
                            dtEnd = todaysDate.AddDays(-7);
                            break;
                    }
                    // The start is the Sunday six days before that Saturday, so the range covers
                    // seven days including both ends.
                    dtStart = dtEnd.AddDays(-6);
                }
                catch (Exception ex)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToProcessLastWeekRange(), ex.Message);
                }
            }
            else if (dateRange == DateRangeEnum.WithinLastMonth)
            {
                try
                {
                    todaysDate = System.DateTime.Today.Date;
                    // Stepping back by today's day number lands on the last day of the previous
                    // month. On day 10, for example, it steps back ten days to day 30 of a 30-day
                    // month, and the next line then steps back 29 days to day 1.
                    dtEnd = todaysDate.AddDays(-todaysDate.Day);
                    dtStart = dtEnd.AddDays(-(dtEnd.Day - 1));
                }
                catch (Exception ex)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToProcessLastMonthRange(), ex.Message);
                }
            }
            else if (dateRange == DateRangeEnum.ChangedOnToday)
            {
                try
                {
                    // Only the end is set for a single-day range. startDate is returned as
                    // MinValue, so callers must read endDate alone for this case.
                    dtEnd = System.DateTime.Today.Date;
                }
                catch (Exception ex)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToProcessToday(), ex.Message);
                }
            }
            else if (dateRange == DateRangeEnum.ChangedOnYesterday)
            {
                try
                {
                    dtEnd = System.DateTime.Today.Date.AddDays(-1);
                }
                catch (Exception ex)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToProcessYesterday(), ex.Message);
                }
            }
            else if (dateRange == DateRangeEnum.LastOneWeek)
            {
                try
                {
                    dtEnd = System.DateTime.Today.Date;
                    // Today plus the six days before it, seven days in all including both ends.
                    dtStart = dtEnd.AddDays(-6);
                }
                catch (Exception ex)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToProcessLastOneWeek(), ex.Message);
                }
            }
            else if (dateRange == DateRangeEnum.LastTwoWeek)
            {
                try
                {
                    dtEnd = System.DateTime.Today.Date;
                    // Today plus the thirteen days before it, fourteen days in all including both
                    // ends.
                    dtStart = dtEnd.AddDays(-13);
                }
                catch (Exception ex)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToProcessLastTwoWeeks(), ex.Message);
                }
            }
            startDate = dtStart;
            endDate = dtEnd;
        }

        /// <summary>
        /// Runs a rule expression against currentRow and reports whether that row matches. An empty
        /// expression counts as Satisfied without filtering. A null exportTable returns
        /// ErrorOccurred with an empty error text and logs nothing. An invalid expression makes
        /// Select throw; the catch turns that into ErrorOccurred and puts the exception message,
        /// after a prefix, into strError.
        /// </summary>
        private MetadataRuleValidationResult EvaluateMetadataRule(out string strError, string plainList, string listWithInternalName)
        {
            MetadataRuleValidationResult result = MetadataRuleValidationResult.ErrorOccurred;
            strError = "";
            if (exportTable != null)
            {
                try
                {
                    // The table is emptied so the filter sees only this item's row. AcceptChanges
                    // marks that row unchanged, so Select's default row state filter still
                    // includes it.
                    exportTable.Rows.Clear();
                    if (currentRow != null)
                    {
                        exportTable.Rows.Add(currentRow);
                        currentRow.AcceptChanges();
                    }

                    // A null expression is not equal to string.Empty, so it goes to Select rather
                    // than to the empty-rule branch.
                    if (plainList != string.Empty)
                    {
                        DataRow[] drFiltered = null;
                        // With useAlternateSelect set and a second expression given, that
                        // expression is used. The list and web callers pass null there.
                        if (useAlternateSelect && listWithInternalName != null)
                            drFiltered = exportTable.Select(listWithInternalName);
                        else
                            drFiltered = exportTable.Select(plainList);

                        // The table holds at most one row, so exactly one match means this item's
                        // row satisfies the expression. No match, and also a missing currentRow,
                        // give NotSatisfied.
                        if (drFiltered != null && drFiltered.Length == 1)
                        {
                            result = MetadataRuleValidationResult.Satisfied;
                        }
                        else
                        {
                            result = MetadataRuleValidationResult.NotSatisfied;
                        }
                    }
                    else
                    {
                        result = MetadataRuleValidationResult.Satisfied;
                    }
                }
                catch (Exception ex)
                {
                    result = MetadataRuleValidationResult.ErrorOccurred;
                    strError = Strings.RuleEvaluationFailed() + ex.Message;
                    ExportLogger.GetInstance().WriteToLog(Strings.RuleErrorCategory(), Strings.UnableToValidateMetadataLogic(), new object[] { ex.Message, listRuleField });
                }
            }
            return result;
        }

        /// <summary>
        /// Decides whether a list is migrated using the list rule settings. Migration happens when
        /// the rule is Satisfied and MigrateIfRuleSatisfied is set, or NotSatisfied and it is not
        /// set. ErrorOccurred or an exception returns false. With the condition off or no list
        /// rules, it returns true.
        /// </summary>
        public bool ShouldMigrateListItem(DocumentSetRef m)
        {
            bool rval = false;
            // This runs before the try, so list context fields such as content type id, context
            // URL and relative URL are refreshed even when no rule applies.
            CaptureListContext(m);

            try
            {
                if (ExportConfig.ListRuleSettings.ApplyMigrationCondition && ExportConfig.ListMetadataRules.Count > 0)
                {
                    ClearExportState();
                    // The list row uses the current time for both dates, a size of 1, the list id
                    // in the size position and the root folder's display name in two positions.
                    // The expression in listRuleField must refer to the columns WriteExportRow
                    // fills from these arguments.
                    WriteExportRow(DateTime.Now, DateTime.Now, (double)1, m.Id, m.RootFolder.Author, itemName, itemParentPath, itemDescription, m.RootFolder.DisplayName, m.RootFolder.DisplayName, contentTypeName, contentTypeId, false, relativeUrl, secondaryValue, contextId, contextUrl, relativeSuffix, relativePath);

                    string strError = string.Empty;
                    MetadataRuleValidationResult mdValidationResult = EvaluateMetadataRule(out strError, listRuleField, null);

                    if ((mdValidationResult == MetadataRuleValidationResult.Satisfied) && ExportConfig.ListRuleSettings.MigrateIfRuleSatisfied)
                    {
                        rval = true;
                    }
                    else if ((mdValidationResult == MetadataRuleValidationResult.NotSatisfied) && !ExportConfig.ListRuleSettings.MigrateIfRuleSatisfied)
                    {
                        rval = true;
                    }
                }
                else
                {
                    rval = true;
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.RuleApplyCategory(), Strings.UnableToApplyListRule(), ex.Message);
            }
            finally
            {
                if (m != null)
                {
                    m = null;
                }
            }
            return rval;
        }

        /// <summary>
        /// Applies the web rule settings with the same decision table as the list variant. Unlike
        /// the list, folder and item variants, it does not reset currentRow afterwards.
        /// </summary>
        public bool ShouldMigrateWebItem(ExportModel.ExportRequest m)
        {
            bool rval = false;

            try
            {
                if (ExportConfig.WebRuleSettings.ApplyMigrationCondition && ExportConfig.WebMetadataRules.Count > 0)
                {
                    ClearExportState();
                    string path = m.ItemPath;
                    // Removes every occurrence of the document name from the item path and trims
                    // the result. For example, "sites/a/b.aspx" with "b.aspx" gives "sites/a/". A
                    // null or empty DocumentName makes Replace throw, and the catch then returns
                    // false.
                    string strParentFolder = path.Replace(m.DocumentName, "").Trim();
                    // The web row has empty strings for most text columns and zero for the numeric
                    // one, with the web id used twice. Only the id, creation value and parent
                    // folder carry item data.
                    WriteExportRow(DateTime.Now, DateTime.Now, (double)1, m.Id, "", "", "", "", "", "", "", m.Created, false, "", 0d, m.Id, strParentFolder, relativeSuffix, relativePath);

                    string strError = string.Empty;
                    MetadataRuleValidationResult mdValidationResult = EvaluateMetadataRule(out strError, webRuleField, null);

                    if ((mdValidationResult == MetadataRuleValidationResult.Satisfied) && ExportConfig.WebRuleSettings.MigrateIfRuleSatisfied)
                    {
                        rval = true;
                    }
                    else if ((mdValidationResult == MetadataRuleValidationResult.NotSatisfied) && !ExportConfig.WebRuleSettings.MigrateIfRuleSatisfied)
                    {
                        rval = true;
                    }

                }
                else
                {
                    rval = true;
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.RuleApplyCategory(), Strings.UnableToApplyWebRule(), ex.Message);
            }
            return rval;
        }

        /// <summary>
        /// Decides whether a folder is migrated. It returns false while skipReason is set, and true
        /// for a file that goes to a converted folder. Otherwise folders in lists with template id
        /// 108 are checked against the item rules, and all other folders against the folder rules.
        /// currentRow is set back to null in finally, so the next call starts a new row.
        /// </summary>
        public bool ShouldMigrateFolderItem(ExportItem spFold, string folderPath, bool isfileToConvertedFolder, double pLevel)
        {
            bool rval = false;
            // LoadItemProperties fills the folder fields, skipReason, skipFolder and matchedRow
            // that the checks below read, so it must run first.
            LoadItemProperties(spFold, false);
            // When migration is disabled, a pending skip flag is cleared instead of being used, so
            // the folder rule branch below is still evaluated.
            if (isMigrationDisabled && skipFolder)
            {
                skipFolder = false;
            }
            try
            {
                // A non-empty skipReason matches no branch, so rval stays false and the folder is
                // not migrated.
                if (string.IsNullOrEmpty(skipReason))
                {
                    if (!isfileToConvertedFolder)
                    {
                        if (spFold.ParentList.TemplateId != 108)
                        {
                            // skipFolder only guards the folder rule branch. The template 108
                            // branch below does not check it.
                            if (ExportConfig.FolderRuleSettings.ApplyMigrationCondition && ExportConfig.FolderMetadataRules.Count > 0 && !skipFolder)
                            {
                                // Tokens and the matched row are applied before WriteExportRow,
                                // and the snapshot field values after it. The rule is then
                                // evaluated against the row built in that order.
                                ApplyTokensFromSnapshot(spFold);
                                CopyRowToExport(matchedRow);
                                WriteExportRow(folderModified, folderCreated, (double)0, folderSize, folderOwner, itemName, itemParentPath, folderParentPath, folderContentType, folderDescription, contentTypeName, contentTypeId, true, relativeUrl, secondaryValue, contextId, contextUrl, relativeSuffix, relativePath);

                                WriteFieldValuesFromSnapshot(spFold);

                                string strError = string.Empty;
                                // Folder rules pass folderRuleValue as the alternate expression,
                                // which EvaluateMetadataRule uses only when useAlternateSelect is
                                // set.
                                MetadataRuleValidationResult mdValidationResult = EvaluateMetadataRule(out strError, folderRuleField, folderRuleValue);

                                if ((mdValidationResult == MetadataRuleValidationResult.Satisfied) && ExportConfig.FolderRuleSettings.MigrateIfRuleSatisfied)
                                {
                                    rval = true;
                                }
                                else if ((mdValidationResult == MetadataRuleValidationResult.NotSatisfied) && !ExportConfig.FolderRuleSettings.MigrateIfRuleSatisfied)
                                {
                                    rval = true;
                                }
                            }
                            else
                            {
                                rval = true;
                            }
                        }
                        else
                        {
                            if (ExportConfig.ItemRuleSettings.ApplyMigrationCondition && ExportConfig.ItemMetadataRules.Count > 0)
                            {
                                ApplyTokensFromItem(spFold.ListItem);
                                CopyRowToExport(matchedRow);
                                WriteExportRow(folderModified, folderCreated, (double)0, folderSize, folderOwner, itemName, itemParentPath, folderParentPath, folderContentType, folderDescription, contentTypeName, contentTypeId, true, relativeUrl, secondaryValue, contextId, contextUrl, relativeSuffix, relativePath);

                                WriteFieldValues(spFold.ListItem);

                                string strError = string.Empty;

                                // Item rule expressions are written against item columns, so the
                                // folder column token is replaced with the item column token
                                // before the item rule is run against this folder's row.
                                string itemRulePlainMetadataFolder = itemRuleField.Replace(Strings.FolderColumnToken(), Strings.ItemColumnToken());

                                MetadataRuleValidationResult mdValidationResult = EvaluateMetadataRule(out strError, itemRulePlainMetadataFolder, itemRuleValue);

                                if ((mdValidationResult == MetadataRuleValidationResult.Satisfied) && ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied)
                                {
                                    rval = true;
                                }
                                else if ((mdValidationResult == MetadataRuleValidationResult.NotSatisfied) && !ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied)
                                {
                                    rval = true;
                                }
                            }
                            else
                            {
                                rval = true;
                            }
                        }
                    }
                    else
                    {
                        rval = true;
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.FolderRuleCategory(), Strings.UnableToApplyFolderRule(), ex.Message);
            }
            finally
            {
                // Clearing currentRow makes the next FillRowFromItem call create a new row instead
                // of reusing this one.
                if (currentRow != null)
                {
                    currentRow = null;
                }
            }
            return rval;
        }

        /// <summary>
        /// Decides whether an exported file item is migrated using the item rule settings. It
        /// follows the same pattern as ShouldMigrateItem, but fills the mapped metadata with
        /// FillRowFromItem and has no single-rule override.
        /// </summary>
        public bool ShouldMigrateExportItem(FileItem m, double pLevel)
        {
            bool rval = false;

            // Runs before the try, so the item fields, matchedRow and skip state are loaded even
            // when no rule applies. Exceptions inside it are logged there and not propagated.
            LoadExportItemState(m);
            if (isMigrationDisabled && skipItem)
            {
                skipItem = false;
            }

            try
            {
                if (string.IsNullOrEmpty(skipReason))
                {
                    // skipItem only blocks rule evaluation. A skipped item with an empty
                    // skipReason falls to the else branch and is migrated.
                    if (ExportConfig.ItemRuleSettings.ApplyMigrationCondition && ExportConfig.ItemMetadataRules.Count > 0 && !skipItem)
                    {
                        ApplyTokensFromRecord(m);
                        CopyRowToExport(matchedRow);
                        WriteExportRow(itemCreated, itemModified, itemSize, itemFullPath, itemOwner, itemName, itemParentPath, itemDescription, itemDisplayName, itemTitle, contentTypeName, contentTypeId, false, relativeUrl, secondaryValue, contextId, contextUrl, relativeSuffix, relativePath);

                        string strError = string.Empty;
                        // Mapped metadata columns are written after WriteExportRow, so they are in
                        // currentRow when the rule expression runs.
                        FillRowFromItem(m);
                        MetadataRuleValidationResult mdValidationResult = EvaluateMetadataRule(out strError, itemRuleField, itemRuleValue);

                        if ((mdValidationResult == MetadataRuleValidationResult.Satisfied) && ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            rval = true;
                        }
                        else if ((mdValidationResult == MetadataRuleValidationResult.NotSatisfied) && !ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            rval = true;
                        }

                        // With migrateOnFallback set, any result that did not lead to migration,
                        // ErrorOccurred included, is turned into a migrate. An exception thrown
                        // earlier in the try skips this step, so the method returns false.
                        if (!rval)
                        {
                            if (migrateOnFallback)
                            {
                                rval = true;
                            }
                        }

                    }
                    else
                    {
                        rval = true;
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.RuleApplyCategory(), Strings.UnableToApplyExportItemRule(), ex.Message);
            }
            finally
            {
                if (currentRow != null)
                {
                    currentRow = null;
                }
            }
            return rval;
        }

        /// <summary>
        /// Decides whether a document item is migrated using the item rule settings, with field
        /// values written by WriteFieldValues. The finally block forces true whenever exactly one
        /// item metadata rule is configured. With one rule, the method returns true even after a
        /// caught exception or a non-empty skipReason.
        /// </summary>
        public bool ShouldMigrateItem(DocumentFile spListItemItem, double pLevel)
        {
            bool rval = false;
            LoadItemState(spListItemItem);
            if (isMigrationDisabled && skipItem)
            {
                skipItem = false;
            }

            try
            {
                if (string.IsNullOrEmpty(skipReason))
                {
                    if (ExportConfig.ItemRuleSettings.ApplyMigrationCondition && ExportConfig.ItemMetadataRules.Count > 0 && !skipItem)
                    {
                        ApplyTokensFromItem(spListItemItem);
                        CopyRowToExport(matchedRow);
                        WriteExportRow(itemCreated, itemModified, itemSize, itemFullPath, itemOwner, itemName, itemParentPath, itemDescription, itemDisplayName, itemTitle, contentTypeName, contentTypeId, false, relativeUrl, secondaryValue, contextId, contextUrl, relativeSuffix, relativePath);

                        string strError = string.Empty;
                        WriteFieldValues(spListItemItem);
                        MetadataRuleValidationResult mdValidationResult = EvaluateMetadataRule(out strError, itemRuleField, itemRuleValue);

                        if ((mdValidationResult == MetadataRuleValidationResult.Satisfied) && ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            rval = true;
                        }
                        else if ((mdValidationResult == MetadataRuleValidationResult.NotSatisfied) && !ExportConfig.ItemRuleSettings.MigrateIfRuleSatisfied)
                        {
                            rval = true;
                        }

                        if (!rval)
                        {
                            if (migrateOnFallback)
                            {
                                rval = true;
                            }
                        }
                    }
                    else
                    {
                        rval = true;
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.RuleApplyCategory(), Strings.UnableToApplyItemRule(), ex.Message);
            }
            finally
            {
                // This runs after every return path of the try, so the single-rule case overrides
                // the rule result, the skip reason and any caught exception alike.
                if (!rval)
                {
                    if (ExportConfig.ItemMetadataRules.Count == 1)
                    {
                        rval = true;
                    }
                }

                if (currentRow != null)
                {
                    currentRow = null;
                }
            }
            return rval;
        }
        #endregion

        #endregion

        #region Rule State

        /// <summary>
        /// Sets every rule-active flag to false and clears the titles, matched row, field mapping
        /// list and rule text. The approval fields go back to their defaults; the status starts as
        /// Pending, or Draft when the site uses draft approval.
        /// </summary>
        private void ResetMigrationState()
        {
            isListRuleActive = false;
            isWebRuleActive = false;
            isFolderRuleActive = false;
            isItemRuleActive = false;
            isListItemActive = false;
            isCustomRuleActive = false;
            isExtraRuleActive = false;
            isDateRuleActive = false;
            defaultWebTitle = Strings.DefaultTitle();
            defaultListTitle = Strings.DefaultTitle();
            currentListTitle = "";
            currentWebUrl = "";
            matchedRow = null;
            // A new list is assigned rather than clearing the old one, so any reference still
            // holding the previous mapping list keeps its contents.
            fieldMappingList = new List<ColumnDefinition>();
            isCacheLoaded = false;
            isLegacyMode = false;
            isDraftMode = false;
            isPublishMode = false;
            rawRuleText = "";
            ruleFilterText = "";
            sourceLabel = "";
            approvalComment = "";
            approvalStatus = SPContentApprovalStatusType.Pending;
            if (SiteSettings.UseDraftApproval)
            {
                approvalStatus = SPContentApprovalStatusType.Draft;
            }
            approvalAuthor = "";
            approvalDetail = "";
            defaultApprovalState = Strings.FlagValue();
        }

        /// <summary>
        /// Inserts or updates a key/value row in logTable, keyed by the rule key, then commits it
        /// with AcceptChanges. Saving the same key twice updates that row instead of adding
        /// another.
        /// </summary>
        private void SaveRuleRecord(string ruleKey, string ruleValue)
        {
            try
            {
                // Rows.Find looks up by primary key and throws if logTable has none. The catch
                // below logs that failure and saves nothing.
                DataRow row = logTable.Rows.Find(ruleKey);
                if (row == null)
                {
                    row = logTable.NewRow();
                    row[Strings.RuleKeyColumn()] = ruleKey;
                    row[Strings.RuleValueColumn()] = ruleValue;
                    logTable.Rows.Add(row);
                }
                else
                {
                    row[Strings.RuleKeyColumn()] = ruleKey;
                    row[Strings.RuleValueColumn()] = ruleValue;
                }
                logTable.AcceptChanges();
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.RuleStateCategory(), Strings.UnableToSaveRuleRecord(), ex.Message);
            }
        }

        /// <summary>
        /// Clears the name, size and status of the current item and sets both timestamps to now.
        /// </summary>
        private void ResetItemState(string itemUrl)
        {
            itemName = "";
            itemSize = 0d;
            itemCreated = DateTime.Now;
            itemModified = DateTime.Now;
            itemStatus = "";
        }

        /// <summary>
        /// Copies a list's template id and name, id and root folder URL into the shared context
        /// fields that the export row is built from.
        /// </summary>
        private void CaptureListContext(DocumentSetRef listRef)
        {
            // The content type fields are cleared before the null check, so a null list leaves
            // them empty. The other context fields then keep their previous values.
            contentTypeId = string.Empty;
            contentTypeName = string.Empty;
            try
            {
                if (listRef != null)
                {
                    contentTypeId = listRef.TemplateId.ToString();
                    contentTypeName = listRef.TemplateName.ToString();
                    contextUrl = listRef.RootFolder.RelativeUrl;
                    contextId = listRef.Id;
                    relativeUrl = listRef.RootFolder.RelativeUrl;
                    // A list has no path below itself, so the relative path and suffix are
                    // blanked.
                    relativePath = "";
                    relativeSuffix = "";
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.RuleStateCategory(), Strings.UnableToCaptureListContext(), ex.Message);
            }
        }

        /// <summary>
        /// Resets the item fields and then, if the item has a file, fills them from the document
        /// and its parent list and web. It also looks up the item's row by URL and stores it as
        /// matchedRow. Exceptions are logged, and the fields assigned up to that point are kept.
        /// </summary>
        private void LoadItemState(DocumentFile item)
        {
            itemName = string.Empty;
            itemSize = 0d;
            itemCreated = DateTime.Now;
            itemModified = DateTime.Now;
            itemTitle = string.Empty;
            itemDisplayName = string.Empty;
            itemFullPath = string.Empty;
            contentTypeId = string.Empty;
            contentTypeName = string.Empty;
            itemOwner = string.Empty;
            itemDescription = string.Empty;
            try
            {
                int dotIndex;
                if (item.HasFile)
                {
                    itemSize = item.Length;
                    itemCreated = item.TimeCreated;
                    itemModified = item.TimeLastModified;
                    itemFullPath = item.FullPath;
                    // Takes the text after the last '.' of the full path. For example,
                    // "docs/report.pdf" gives "pdf"; a path without a dot gives the whole path,
                    // since LastIndexOf returns -1.
                    itemName = itemFullPath.Substring(itemFullPath.LastIndexOf('.') + 1, itemFullPath.Length - (itemFullPath.LastIndexOf('.') + 1));
                    itemOwner = item.Author;
                    itemDescription = item.Description;
                    contextId = item.ParentList.Id;
                    contentTypeId = item.ParentList.TemplateId.ToString();
                    contentTypeName = item.ParentList.TemplateName.ToString();
                    // Strips the list URL's length from the start of the item URL. For example,
                    // "lists/docs/a/b.txt" under "lists/docs" gives "/a/b.txt". An item URL
                    // shorter than the list URL throws, and the catch logs it.
                    relativePath = item.Url.Remove(0, item.ParentList.Url.Length);
                    contextUrl = item.ParentWeb.RelativeUrl;
                    // With a dot present, the name is computed again in the same way and the
                    // parent path becomes the full path up to the dot, such as "docs/report".
                    dotIndex = itemFullPath.LastIndexOf('.');
                    if (dotIndex > -1)
                    {
                        itemName = itemFullPath.Substring(dotIndex + 1, itemFullPath.Length - (dotIndex + 1));
                        itemParentPath = itemFullPath.Remove(dotIndex);
                    }
                    itemVersion = item.Version.ToString();
                    itemLevel = item.Level.ToString();
                    // Title and display name keep only the text after the first lookup separator,
                    // matching how user values are split in FillRowFromItem.
                    if (item.Title.Contains(Strings.LookupSeparator()))
                    {
                        itemTitle = item.Title.Substring(item.Title.IndexOf(Strings.LookupSeparator()) + 1);
                    }
                    else
                    {
                        itemTitle = item.Title;
                    }
                    if (item.DisplayName.Contains(Strings.LookupSeparator()))
                    {
                        itemDisplayName = item.DisplayName.Substring(item.DisplayName.IndexOf(Strings.LookupSeparator()) + 1);
                    }
                    else
                    {
                        itemDisplayName = item.DisplayName;
                    }
                }
                DataRow[] rows = null;
                // The lookup runs even for items without a file. matchedRow is only assigned on a
                // match; otherwise it keeps its existing value, which ResetMigrationState sets to
                // null.
                rows = FindMatchingRows(item.Url);
                if (rows != null && rows.Length != 0)
                {
                    matchedRow = rows[0];
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.RuleStateCategory(), Strings.UnableToLoadItemState(), ex.Message);
            }
        }

        /// <summary>
        /// Loads state for an exported file item. It follows the same steps as LoadItemState, but
        /// takes the full path from ResolveSourceUrl and resets the parent path to empty. The
        /// content type fields are not cleared at the start, so an item without a file keeps the
        /// previous values.
        /// </summary>
        private void LoadExportItemState(FileItem item)
        {
            itemName = string.Empty;
            itemSize = 0d;
            itemCreated = DateTime.Now;
            itemModified = DateTime.Now;
            itemTitle = string.Empty;
            itemDisplayName = string.Empty;
            itemFullPath = string.Empty;
            itemOwner = string.Empty;
            itemDescription = string.Empty;
            itemParentPath = string.Empty;
            try
            {
                if (item.HasFile)
                {
                    // The size is left at zero even when the item has a file.
                    itemSize = 0d;
                    itemCreated = item.TimeCreated;
                    itemModified = item.TimeLastModified;
                    itemFullPath = ResolveSourceUrl(item);
                    // Takes the text after the last '.' of the resolved path, or the whole path
                    // when it has no dot; the parent path stays empty here.
                    itemName = itemFullPath.Substring(itemFullPath.LastIndexOf('.') + 1, itemFullPath.Length - (itemFullPath.LastIndexOf('.') + 1));
                    itemOwner = item.Author;
                    itemDescription = item.Description;
                    contextId = item.ParentList.Id;
                    contentTypeId = item.ParentList.TemplateId.ToString();
                    contentTypeName = item.ParentList.TemplateName.ToString();
                    relativePath = item.Url.Remove(0, item.ParentList.Url.Length);
                    contextUrl = item.ParentWeb.RelativeUrl;
                    itemVersion = item.Version.ToString();
                    itemLevel = item.Level.ToString();
                    if (item.Title.Contains(Strings.LookupSeparator()))
                    {
                        itemTitle = item.Title.Substring(item.Title.IndexOf(Strings.LookupSeparator()) + 1);
                    }
                    else
                    {
                        itemTitle = item.Title;
                    }
                    if (item.DisplayName.Contains(Strings.LookupSeparator()))
                    {
                        itemDisplayName = item.DisplayName.Substring(item.DisplayName.IndexOf(Strings.LookupSeparator()) + 1);
                    }
                    else
                    {
                        itemDisplayName = item.DisplayName;
                    }
                }
                // matchedRow is assigned only when the URL lookup returns at least one row, and
                // the first row is used.
                DataRow[] rows = null;
                rows = FindMatchingRows(item.Url);
                if (rows != null && rows.Length != 0)
                {
                    matchedRow = rows[0];
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.RuleStateCategory(), Strings.UnableToLoadExportItemState(), ex.Message);
            }
        }

        #endregion

    }
}
