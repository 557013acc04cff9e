/*
 * Builds the mainTable and altTable schemas, turns condition lines from ImportSettings into filter
 * text with concrete dates, fills timestamp placeholders in that text for each item, and prepares
 * rows. BuildMainTable and BuildAltTable clone MetadataTable and add fixed columns. When
 * ImportSettings.dkv.dig is true, they also store the rewritten conditions in OutputPath or
 * ArchivePath and set isUnfiltered. The ReplaceDateTokens overloads copy that text into
 * TargetSchema, so the matching Build method has to run first. CopyRowToTable and FillDataRow
 * create and fill rows for either table, and each method logs exceptions instead of rethrowing,
 * which can leave shared fields partly updated.
 */
using System;
using System.Collections.ObjectModel;
using System.Text;
using System.Data;
using System.Windows.Forms;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using System.Globalization;
using System.Web.Security;
using Messages = Resources.Messages;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Gives mainTable its columns. When ImportSettings.dkv.dig is true, it also joins the
        /// lines from section.KAttG into one condition string held in OutputPath and decides
        /// isUnfiltered. Exceptions are logged under ccg by the outer catch, or under ccf when they
        /// come from condition parsing, and the method returns without rethrowing.
        /// </summary>
        private void BuildMainTable()
        {
            try
            {
                // The flag is read once here and decides whether the condition parsing below runs
                // at all; when it is false, OutputPath and isUnfiltered are left untouched.
                bool EnableListRoles = ImportSettings.dkv.dig;
                // mainTable is replaced by a new table on each call, so rows from an earlier build
                // are dropped.
                mainTable = new DataTable();
                if (MetadataTable != null)
                {
                    // DataTable.Clone copies only the column structure of MetadataTable, not its
                    // rows, so mainTable starts empty with the same columns.
                    mainTable = MetadataTable.Clone();
                    foreach (DataColumn dc in mainTable.Columns)
                    {
                        // Each cloned column name gets the ccd text appended, so a column named X
                        // becomes X followed by ccd.
                        dc.ColumnName = dc.ColumnName + Messages.ccd();
                    }
                }

                string condition = "";
                string rangeToken;
                int startIdx;
                int endIdx;
                int len;
                string fieldName;
                string conditionField;

                // The fixed columns are added only when TaskType differs from both bfo and bfw.
                // For those two task types mainTable holds just the cloned columns, and
                // isUnfiltered is forced to true further down.
                if (TaskType != Messages.bfo())
                {
                    if (TaskType != Messages.bfw())
                    {
                        // Nine of these names (bzh, cbm, bwv, cbn, cbo, cbq, cbr, cbs, cbt) are
                        // the ones FillDataRow writes. Their order fixes the positions that the
                        // ItemArray copy in CopyRowToTable relies on. If a name already exists in
                        // the table, Columns.Add throws DuplicateNameException, and the outer
                        // catch leaves mainTable only partly built.
                        mainTable.Columns.Add(new DataColumn(Messages.cav(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cax(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cay(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cba(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cbc(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cbe(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cbg(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cbi(), typeof(string)));
                        // The five DateTime columns from bzh to cbo are also added to altTable,
                        // which lets FillDataRow write them into a row from either table.
                        mainTable.Columns.Add(new DataColumn(Messages.bzh(), typeof(System.DateTime)));
                        mainTable.Columns.Add(new DataColumn(Messages.cbm(), typeof(System.DateTime)));
                        mainTable.Columns.Add(new DataColumn(Messages.bwv(), typeof(System.DateTime)));
                        mainTable.Columns.Add(new DataColumn(Messages.cbn(), typeof(System.DateTime)));
                        mainTable.Columns.Add(new DataColumn(Messages.cbo(), typeof(System.DateTime)));
                        mainTable.Columns.Add(new DataColumn(Messages.cbs(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cbt(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cbr(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cbq(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.byx(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.byz(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.bzb(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.bzd(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.bzj(), typeof(System.DateTime)));
                        mainTable.Columns.Add(new DataColumn(Messages.bzk(), typeof(System.DateTime)));
                        mainTable.Columns.Add(new DataColumn(Messages.bzo(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.bzq(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.bzs(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.bzu(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.bzw(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.bzy(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.caa(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.cac(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cae(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.cag(), typeof(bool)));
                        mainTable.Columns.Add(new DataColumn(Messages.cai(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.cak(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cam(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.cao(), typeof(int)));
                        mainTable.Columns.Add(new DataColumn(Messages.cap(), typeof(string)));
                        mainTable.Columns.Add(new DataColumn(Messages.car(), typeof(int)));
                    }
                }

                // The condition pass sits in its own try, so a bad line stops only this part and
                // the columns built above are kept.
                if (EnableListRoles)
                {
                    try
                    {
                        // The condition lines come from the dkv section of ImportSettings;
                        // BuildAltTable reads its lines from dkw instead.
                        App.Models.DKqpn section = ImportSettings.dkv;
                        App.Models.ae conditions = section.KAttG;
                        StringBuilder conditionBuilder = new StringBuilder();
                        ReadOnlyCollection<string> customConditionString2 = conditions.KAttG();
                        // isUnfiltered starts true for this pass, and only a matching condition
                        // field below can turn it false.
                        isUnfiltered = true;
                        int datecount = 1;
                        // Lines are handled in order, and their rewritten forms are joined in that
                        // same order.
                        foreach (string conditionLine in customConditionString2)
                        {
                            // Each line is cut at the first bmc and the first bmd marker. The
                            // trimmed text between them is the field name, and the text from two
                            // characters after bmd is the range token. If a marker is missing,
                            // IndexOf gives -1 and Substring can throw
                            // ArgumentOutOfRangeException; the inner catch logs it, the remaining
                            // lines are skipped, and OutputPath keeps its earlier value.
                            startIdx = conditionLine.IndexOf(Messages.bmc());
                            endIdx = conditionLine.IndexOf(Messages.bmd());
                            // len counts the characters from endIdx + 2 to the end of the line.
                            // For a 20-character line with endIdx 5, len is 20 - 7 = 13, so
                            // Substring(7, 13) reaches the last character.
                            len = conditionLine.Length - (endIdx + 2);
                            fieldName = conditionLine.Substring(startIdx + 1, endIdx - (startIdx + 1)).Trim();
                            // When the line ends with bmk, the token is cut shorter from its end.
                            // With len 13, the first cut keeps 12 characters. If that trimmed
                            // token still ends with bmk, datecount becomes 2 and the next cut
                            // keeps 11, and so on.
                            if (conditionLine.EndsWith(Messages.bmk()))
                            {
                                // datecount is reset for every such line, so a count left from an
                                // earlier line does not shorten this one.
                                datecount = 1;
                                rangeToken = conditionLine.Substring(endIdx + 2, len - 1).Trim();
                                while (rangeToken.EndsWith(Messages.bmk()))
                                {
                                    datecount = datecount + 1;
                                    rangeToken = conditionLine.Substring(endIdx + 2, len - datecount).Trim();
                                }
                            }
                            else
                            {
                                // Without a trailing bmk, the whole rest of the line after the bmd
                                // marker, trimmed, is the token.
                                rangeToken = conditionLine.Substring(endIdx + 2, len).Trim();
                            }
                            // Tokens are compared by exact, case-sensitive equality, and each maps
                            // to one DateRangeEnum value passed to GetDateRange. A token matching
                            // none of them falls through to the final else, and the line is kept
                            // as written.
                            if (rangeToken == Messages.bxa())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.WithinThisWeek, out fromDt, out toDt);
                                // The replacement text names the field a second time between the
                                // two dates, so the single token becomes a from-and-to pair around
                                // fieldName. ToShortDateString follows the current culture's short
                                // date pattern, so the written dates depend on the machine's
                                // culture settings.
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                // String.Replace swaps every occurrence of the token in the whole
                                // line, not only the part after the bmd marker.
                                string replaced = conditionLine.Replace(Messages.bxa(), rangeText);
                                // Each rewritten line is followed by bgg before the next is
                                // appended; the Trim after the loop removes whitespace at the two
                                // ends of the joined text.
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxc())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.WithinThisMonth, out fromDt, out toDt);
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxc(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxe())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.WithinLastWeek, out fromDt, out toDt);
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxe(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxg())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.WithinLastMonth, out fromDt, out toDt);
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxg(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxj())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                // For the today and yesterday tokens only toDt is written, after
                                // the bxi text, so the line compares against one date rather than
                                // a range.
                                GetDateRange(DateRangeEnum.ChangedOnToday, out fromDt, out toDt);
                                string rangeText = Messages.bxi() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxj(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxl())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.ChangedOnYesterday, out fromDt, out toDt);
                                string rangeText = Messages.bxi() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxl(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxn())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                // LastOneWeek and LastTwoWeek use the same two-date form as the
                                // week and month tokens; only the DateRangeEnum value given to
                                // GetDateRange differs.
                                GetDateRange(DateRangeEnum.LastOneWeek, out fromDt, out toDt);
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxn(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxp())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.LastTwoWeek, out fromDt, out toDt);
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxp(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else
                            {
                                // Lines whose token matches none of the cases above are copied
                                // unchanged.
                                conditionBuilder.Append(conditionLine + Messages.bgg());
                            }

                            // conditionField is computed the same way as fieldName above and holds
                            // the same text.
                            conditionField = conditionLine.Substring(startIdx + 1, endIdx - (startIdx + 1)).Trim();
                            // A condition turns isUnfiltered off only when its field ends with
                            // cce, compared case-insensitively, and also equals cbs, cbr, cbq or
                            // cch. That equality test is case-sensitive, so a field differing only
                            // in letter case keeps isUnfiltered true.
                            if (conditionField.EndsWith(Messages.cce(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                if (conditionField == Messages.cbs() || conditionField == Messages.cbr() || conditionField == Messages.cbq() || conditionField == Messages.cch())
                                {
                                    isUnfiltered = false;
                                }
                            }
                        }
                        // The bfo and bfw task types always end unfiltered, whatever the
                        // conditions said; these are the same types for which no fixed columns
                        // were added.
                        isUnfiltered = isUnfiltered || TaskType == Messages.bfo() || TaskType == Messages.bfw();
                        condition = conditionBuilder.ToString().Trim();
                        // OutputPath receives the full condition text, which the FileItem overload
                        // of ReplaceDateTokens later copies into TargetSchema. If parsing threw,
                        // this assignment is skipped.
                        OutputPath = condition;
                    }
                    catch (Exception ex)
                    {
                        // Errors while reading or rewriting conditions are logged under ccf; the
                        // columns already added stay in mainTable.
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                                    , Messages.ccf(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors outside the condition parsing, such as a failed clone or column add, are
                // logged under ccg.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                            , Messages.ccg(), ex.Message);
            }
        }
        /// <summary>
        /// Builds altTable and the ArchivePath condition text by the same steps as BuildMainTable,
        /// but with a shorter fixed column set and condition lines from ImportSettings.dkw. The
        /// enabling flag is still read from ImportSettings.dkv.dig.
        /// </summary>
        private void BuildAltTable()
        {
            try
            {
                bool EnableListRoles = ImportSettings.dkv.dig;
                // altTable is rebuilt from scratch on each call, discarding any earlier rows.
                altTable = new DataTable();
                if (MetadataTable != null)
                {
                    // As for mainTable, only the MetadataTable schema is copied, and each column
                    // name gets the ccd suffix.
                    altTable = MetadataTable.Clone();
                    foreach (DataColumn dc in altTable.Columns)
                    {
                        dc.ColumnName = dc.ColumnName + Messages.ccd();
                    }
                }

                string condition = "";
                string rangeToken;
                int startIdx;
                int endIdx;
                int len;
                string fieldName;
                string conditionField;

                // For the bfo and bfw task types altTable has no fixed columns, so FillDataRow
                // with isAltRow true cannot find bzh, and its write ends in the log.
                if (TaskType != Messages.bfo())
                {
                    if (TaskType != Messages.bfw())
                    {
                        // These five DateTime columns match those in mainTable. cbp is the one
                        // column found only here, and it is what FillDataRow writes for alternate
                        // rows.
                        altTable.Columns.Add(new DataColumn(Messages.bzh(), typeof(System.DateTime)));
                        altTable.Columns.Add(new DataColumn(Messages.cbm(), typeof(System.DateTime)));
                        altTable.Columns.Add(new DataColumn(Messages.bwv(), typeof(System.DateTime)));
                        altTable.Columns.Add(new DataColumn(Messages.cbn(), typeof(System.DateTime)));
                        altTable.Columns.Add(new DataColumn(Messages.cbo(), typeof(System.DateTime)));
                        altTable.Columns.Add(new DataColumn(Messages.cbp(), typeof(string)));
                    }
                }

                if (EnableListRoles)
                {
                    try
                    {
                        // Condition lines come from the dkw section here, so the two tables can
                        // carry different filters.
                        App.Models.cDkmmZ section = ImportSettings.dkw;
                        App.Models.Dth3t conditions = section.KAttG;
                        StringBuilder conditionBuilder = new StringBuilder();
                        ReadOnlyCollection<string> customConditionString2 = conditions.KAttG();
                        // This resets the same isUnfiltered field that BuildMainTable sets, so the
                        // value left by whichever Build method ran last is the one that remains.
                        isUnfiltered = true;
                        int datecount = 1;
                        foreach (string conditionLine in customConditionString2)
                        {
                            startIdx = conditionLine.IndexOf(Messages.bmc());
                            endIdx = conditionLine.IndexOf(Messages.bmd());
                            len = conditionLine.Length - (endIdx + 2);
                            // Field name and range token are split out as in BuildMainTable: the
                            // text between the first bmc and bmd markers, and the rest of the line
                            // from two characters after bmd, less any trailing bmk text.
                            fieldName = conditionLine.Substring(startIdx + 1, endIdx - (startIdx + 1)).Trim();
                            if (conditionLine.EndsWith(Messages.bmk()))
                            {
                                datecount = 1;
                                rangeToken = conditionLine.Substring(endIdx + 2, len - 1).Trim();
                                while (rangeToken.EndsWith(Messages.bmk()))
                                {
                                    datecount = datecount + 1;
                                    rangeToken = conditionLine.Substring(endIdx + 2, len - datecount).Trim();
                                }
                            }
                            else
                            {
                                rangeToken = conditionLine.Substring(endIdx + 2, len).Trim();
                            }
                            // Tokens map to the same DateRangeEnum values and replacement shapes
                            // as in BuildMainTable.
                            if (rangeToken == Messages.bxa())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.WithinThisWeek, out fromDt, out toDt);
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxa(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxc())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.WithinThisMonth, out fromDt, out toDt);
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxc(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxe())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.WithinLastWeek, out fromDt, out toDt);
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxe(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxg())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.WithinLastMonth, out fromDt, out toDt);
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxg(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxj())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.ChangedOnToday, out fromDt, out toDt);
                                string rangeText = Messages.bxi() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxj(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxl())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.ChangedOnYesterday, out fromDt, out toDt);
                                string rangeText = Messages.bxi() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxl(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxn())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.LastOneWeek, out fromDt, out toDt);
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxn(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else if (rangeToken == Messages.bxp())
                            {
                                DateTime fromDt;
                                DateTime toDt;
                                GetDateRange(DateRangeEnum.LastTwoWeek, out fromDt, out toDt);
                                string rangeText = Messages.bwx() + fromDt.ToShortDateString() + Messages.bwy() + fieldName + Messages.bwz() + toDt.ToShortDateString() + Messages.bwc();
                                string replaced = conditionLine.Replace(Messages.bxp(), rangeText);
                                conditionBuilder.Append(replaced + Messages.bgg());
                            }
                            else
                            {
                                conditionBuilder.Append(conditionLine + Messages.bgg());
                            }

                            conditionField = conditionLine.Substring(startIdx + 1, endIdx - (startIdx + 1)).Trim();
                            if (conditionField.EndsWith(Messages.cce(), StringComparison.InvariantCultureIgnoreCase))
                            {
                                // cch is not in this list, so a condition on a cch field leaves
                                // isUnfiltered true in this pass.
                                if (conditionField == Messages.cbs() || conditionField == Messages.cbr() || conditionField == Messages.cbq())
                                {
                                    isUnfiltered = false;
                                }
                            }
                        }
                        // As in BuildMainTable, the bfo and bfw task types end unfiltered.
                        isUnfiltered = isUnfiltered || TaskType == Messages.bfo() || TaskType == Messages.bfw();
                        condition = conditionBuilder.ToString().Trim();
                        // ArchivePath receives the joined text that the DocumentSource overload of
                        // ReplaceDateTokens copies into TargetSchema.
                        ArchivePath = condition;
                    }
                    catch (Exception ex)
                    {
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                                    , Messages.ccf(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                            , Messages.ccg(), ex.Message);
            }
        }
        /// <summary>
        /// Copies OutputPath into TargetSchema and replaces the cbw, cby, cbz and ccc placeholders
        /// with timestamps for the given file item, setting hasTokens when any placeholder is
        /// present. The replacements run in that order, each on the text already changed by earlier
        /// steps. An exception, including one from a null OutputPath, is logged under cbx and
        /// leaves TargetSchema and hasTokens at whatever they had reached.
        /// </summary>
        private void ReplaceDateTokens(RemoteSiteModel.FileItem item, string objectGUID)
        {
            DateTime dtVal = System.DateTime.Now;
            DateTime curDt = System.DateTime.Now;
            RemoteSiteModel.FileItem fileItem = item;
            string currentObject = objectGUID;
            try
            {
                // hasTokens starts false on each call and becomes true as soon as any one
                // placeholder is found.
                hasTokens = false;
                if (mainTable != null)
                {
                    // Rows.Clear empties mainTable before any token is examined, so rows from the
                    // previous item are gone even when the text has no placeholders.
                    mainTable.Rows.Clear();
                }
                // TargetSchema is rebuilt from OutputPath on each call, so replacements made for
                // the previous item never carry over.
                TargetSchema = OutputPath.ToString();
                // The cbw placeholder takes the item's modified time.
                if (TargetSchema.Contains(Messages.cbw()) == true)
                {
                    hasTokens = true;
                    if (fileItem.ObjectExists() == true)
                    {
                        // The modified time is turned to text and parsed back with the invariant
                        // culture; AssumeUniversal with AdjustToUniversal treats text without an
                        // offset as UTC and returns a UTC value. If the parse fails, the current
                        // UTC time is used, and the item's URL is logged under cbx with bws.
                        if (!DateTime.TryParse(fileItem.GetTimeModified().ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out curDt))
                        {
                            curDt = System.DateTime.UtcNow;
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                            , Messages.cbx(), new object[] { Messages.bws(), fileItem.GetFullUrl() });
                        }
                        // One second is added after a parse or fallback, so 10:00:00 becomes
                        // 10:00:01; the MinValue used for a missing item gets no added second.
                        curDt = curDt.AddSeconds(1);
                    }
                    else
                    {
                        curDt = System.DateTime.MinValue;
                    }
                    // The time is written with the blf format string, between bwt and bwu.
                    TargetSchema = TargetSchema.Replace(Messages.cbw(), Messages.bwt()
                                            + curDt.ToString(Messages.blf()) + Messages.bwu());
                }

                // The cby placeholder takes the value stored for this item in Reporter instead of
                // a file time.
                if (TargetSchema.Contains(Messages.cby()) == true)
                {
                    hasTokens = true;
                    // ResetStatus is called on the item before ObjectExists is checked for this
                    // placeholder; the DocumentSource overload makes no such call.
                    fileItem.ResetStatus();
                    if (fileItem.ObjectExists() == true)
                    {
                        // Rows.Find searches Reporter's primary key with the full URL and
                        // objectGUID, in that order, so Reporter needs a two-column primary key of
                        // that shape; without a primary key Find throws and the error is logged.
                        // Column index 1 of the found row holds the time used.
                        DataRow metadataRow = Reporter.Rows.Find(new object[] { fileItem.GetFullUrl(), currentObject });
                        if (metadataRow != null)
                        {
                            // A null or DBNull value falls back to DateTime.MinValue.
                            if (metadataRow[1] != null && metadataRow[1] != DBNull.Value)
                            {
                                // Convert.ToDateTime accepts a DateTime or convertible text; a
                                // value it cannot convert throws, and the outer catch logs it.
                                dtVal = Convert.ToDateTime(metadataRow[1]);
                            }
                            else
                            {
                                dtVal = System.DateTime.MinValue;
                            }
                        }
                        else
                        {
                            dtVal = System.DateTime.MinValue;
                        }
                    }
                    else
                    {
                        dtVal = System.DateTime.MinValue;
                    }
                    // This value is joined with DateTime's default ToString, which follows the
                    // current culture, unlike the blf format used for cbw and cbz.
                    TargetSchema = TargetSchema.Replace(Messages.cby(), Messages.bwt()
                                            + dtVal + Messages.bwu());
                }

                // The cbz placeholder takes the item's created time, which is parsed, defaulted
                // and shifted by one second in the same way as the modified time.
                if (TargetSchema.Contains(Messages.cbz()) == true)
                {
                    hasTokens = true;
                    if (fileItem.ObjectExists() == true)
                    {
                        // A failed parse of the created time is logged with cca instead of bws.
                        if (!DateTime.TryParse(fileItem.GetTimeCreated().ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dtVal))
                        {
                            dtVal = System.DateTime.UtcNow;
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                            , Messages.cbx(), new object[] { Messages.cca(), fileItem.GetFullUrl() });
                        }
                        dtVal = dtVal.AddSeconds(1);
                    }
                    else
                    {
                        dtVal = System.DateTime.MinValue;
                    }
                    // The created time is written after ccb instead of bwt.
                    TargetSchema = TargetSchema.Replace(Messages.cbz(), Messages.ccb()
                                            + dtVal.ToString(Messages.blf()) + Messages.bwu());
                }
                // The ccc placeholder repeats the Reporter lookup used for cby but is written with
                // the ccb prefix.
                if (TargetSchema.Contains(Messages.ccc()) == true)
                {
                    hasTokens = true;
                    if (fileItem.ObjectExists() == true)
                    {
                        DataRow metadataRow = Reporter.Rows.Find(new object[] { fileItem.GetFullUrl(), currentObject });
                        if (metadataRow != null)
                        {
                            if (metadataRow[1] != null && metadataRow[1] != DBNull.Value)
                            {
                                dtVal = Convert.ToDateTime(metadataRow[1]);
                            }
                            else
                            {
                                dtVal = System.DateTime.MinValue;
                            }
                        }
                        else
                        {
                            dtVal = System.DateTime.MinValue;
                        }
                    }
                    else
                    {
                        dtVal = System.DateTime.MinValue;
                    }
                    // Like cby, this value uses the default current-culture DateTime text.
                    TargetSchema = TargetSchema.Replace(Messages.ccc(), Messages.ccb()
                                            + dtVal + Messages.bwu());
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                            , Messages.cbx(), ex.Message);
            }
        }
        /// <summary>
        /// Same steps as the FileItem overload, but for a DocumentSource: it starts from
        /// ArchivePath, clears altTable, and makes no ResetStatus call before the Reporter lookups.
        /// </summary>
        private void ReplaceDateTokens(RemoteSiteModel.DocumentSource item, string objectGUID)
        {
            DateTime dtVal = System.DateTime.Now;
            DateTime curDt = System.DateTime.Now;
            RemoteSiteModel.DocumentSource source = item;
            string currentObject = objectGUID;
            try
            {
                hasTokens = false;
                if (altTable != null)
                {
                    // altTable is emptied on each call, before any placeholder is checked.
                    altTable.Rows.Clear();
                }
                // A null ArchivePath throws here; the catch logs it, and TargetSchema keeps its
                // previous value.
                TargetSchema = ArchivePath.ToString();
                if (TargetSchema.Contains(Messages.cbw()) == true)
                {
                    hasTokens = true;
                    if (source.ObjectExists() == true)
                    {
                        // Same invariant-culture round trip as for a file item; a failed parse
                        // falls back to UTC now and logs bws with the URL.
                        if (!DateTime.TryParse(source.GetTimeModified().ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out curDt))
                        {
                            curDt = System.DateTime.UtcNow;
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                            , Messages.cbx(), new object[] { Messages.bws(), source.GetFullUrl() });
                        }
                        curDt = curDt.AddSeconds(1);
                    }
                    else
                    {
                        curDt = System.DateTime.MinValue;
                    }
                    TargetSchema = TargetSchema.Replace(Messages.cbw(), Messages.bwt()
                                            + curDt.ToString(Messages.blf()) + Messages.bwu());
                }

                if (TargetSchema.Contains(Messages.cby()) == true)
                {
                    hasTokens = true;
                    // metadataRow stays null when the source does not exist, and the value then
                    // falls back to DateTime.MinValue.
                    DataRow metadataRow = null;
                    if (source.ObjectExists() == true)
                    {
                        // The key order is full URL first, then objectGUID, matching Reporter's
                        // two-column primary key.
                        metadataRow = Reporter.Rows.Find(new object[] { source.GetFullUrl(), currentObject });
                        if (metadataRow != null)
                        {
                            if (metadataRow[1] != null && metadataRow[1] != DBNull.Value)
                            {
                                dtVal = Convert.ToDateTime(metadataRow[1]);
                            }
                            else
                            {
                                dtVal = System.DateTime.MinValue;
                            }
                        }
                        else
                        {
                            dtVal = System.DateTime.MinValue;
                        }
                    }
                    else
                    {
                        dtVal = System.DateTime.MinValue;
                    }
                    TargetSchema = TargetSchema.Replace(Messages.cby(), Messages.bwt()
                                            + dtVal + Messages.bwu());
                }

                if (TargetSchema.Contains(Messages.cbz()) == true)
                {
                    hasTokens = true;
                    if (source.ObjectExists() == true)
                    {
                        // A failed parse of the created time is logged with cca.
                        if (!DateTime.TryParse(source.GetTimeCreated().ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dtVal))
                        {
                            dtVal = System.DateTime.UtcNow;
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                            , Messages.cbx(), new object[] { Messages.cca(), source.GetFullUrl() });
                        }
                        dtVal = dtVal.AddSeconds(1);
                    }
                    else
                    {
                        dtVal = System.DateTime.MinValue;
                    }
                    TargetSchema = TargetSchema.Replace(Messages.cbz(), Messages.ccb()
                                            + dtVal.ToString(Messages.blf()) + Messages.bwu());
                }
                if (TargetSchema.Contains(Messages.ccc()) == true)
                {
                    hasTokens = true;
                    DataRow metadataRow = null;
                    if (source.ObjectExists() == true)
                    {
                        metadataRow = Reporter.Rows.Find(new object[] { source.GetFullUrl(), currentObject });
                        if (metadataRow != null)
                        {
                            if (metadataRow[1] != null && metadataRow[1] != DBNull.Value)
                            {
                                dtVal = Convert.ToDateTime(metadataRow[1]);
                            }
                            else
                            {
                                dtVal = System.DateTime.MinValue;
                            }
                        }
                        else
                        {
                            dtVal = System.DateTime.MinValue;
                        }
                    }
                    else
                    {
                        dtVal = System.DateTime.MinValue;
                    }
                    // As with cby, the default current-culture DateTime text is written here.
                    TargetSchema = TargetSchema.Replace(Messages.ccc(), Messages.ccb()
                                            + dtVal + Messages.bwu());
                }
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                            , Messages.cbx(), ex.Message);
            }
        }
        /// <summary>
        /// When ImportSettings.dkv.dig is true, replaces targetRow with a fresh row of altTable or
        /// mainTable, chosen by useAltTable, and copies sourceRow's values into it; otherwise
        /// targetRow comes back unchanged. If the chosen table is null, the passed row is returned
        /// as is, without being deleted.
        /// </summary>
        private DataRow CopyRowToTable(DataRow sourceRow, DataRow targetRow, bool useAltTable)
        {
            bool EnableListRoles = ImportSettings.dkv.dig;
            if (EnableListRoles)
            {
                try
                {
                    if (useAltTable == true)
                    {
                        if (altTable != null)
                        {
                            if (targetRow != null)
                            {
                                // Delete marks a row attached to a table as Deleted, or removes it
                                // if it was only Added; the local reference is then dropped so a
                                // new row takes its place.
                                targetRow.Delete();
                                targetRow = null;
                            }
                            if (targetRow == null)
                            {
                                // NewRow returns a detached row with the table's columns; it is
                                // not added to Rows here.
                                targetRow = altTable.NewRow();
                            }
                            // With a null sourceRow, the new row keeps the table's default values.
                            if (sourceRow != null)
                            {
                                object[] itemArray = sourceRow.ItemArray;
                                // ItemArray copies values by position, not by column name, so
                                // sourceRow's columns must line up with the table's column order.
                                // More values than columns, or a value that cannot convert to a
                                // column's type, throws and is logged under cbv.
                                targetRow.ItemArray = itemArray;
                            }
                        }
                    }
                    else
                    {
                        if (mainTable != null)
                        {
                            if (targetRow != null)
                            {
                                targetRow.Delete();
                                targetRow = null;
                            }
                            if (targetRow == null)
                            {
                                targetRow = mainTable.NewRow();
                            }
                            if (sourceRow != null)
                            {
                                object[] itemArray = sourceRow.ItemArray;
                                targetRow.ItemArray = itemArray;
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                                , Messages.cbv(), ex.Message);
                }
            }
            // The result is the original targetRow when the flag is off or the chosen table is
            // null, and the new row otherwise. It is null if an exception came between Delete and
            // NewRow.
            return targetRow;
        }
        /// <summary>
        /// Writes date range and label values into row when ImportSettings.dkv.dig is true, then
        /// returns the same row. The five date columns exist in both tables; isAltRow then picks
        /// the cbp column of altTable or the cbq, cbr, cbs and cbt columns of mainTable, so it must
        /// match the table the row came from. A missing column, a null row or a failed conversion
        /// is logged under cbu.
        /// </summary>
        private DataRow FillDataRow(DateTime fromDt, DateTime todt, DateTime dtLessThan, string dateVal, double numericValue, string labelText, bool isAltRow, DataRow row)
        {
            DateTime fromDate = fromDt;
            DateTime toDate = todt;
            DateTime lessThanDate = dtLessThan;
            string dateText = dateVal;
            double sizeValue = numericValue;
            string labelValue = labelText;
            bool altRow = isAltRow;
            DataRow targetRow = row;
            bool isEnabled = ImportSettings.dkv.dig;
            if (isEnabled)
            {
                try
                {
                    // The short date text goes into a column declared DateTime in both tables, so
                    // the DataRow converts it on assignment; cbm and cbn take the same dates
                    // converted with ToUniversalTime.
                    targetRow[Messages.bzh()] = fromDate.ToShortDateString();
                    // ToUniversalTime treats a Local or Unspecified value as local time and shifts
                    // it to UTC; a value already in UTC is unchanged.
                    targetRow[Messages.cbm()] = fromDate.ToUniversalTime();
                    targetRow[Messages.bwv()] = toDate.ToShortDateString();
                    targetRow[Messages.cbn()] = toDate.ToUniversalTime();
                    // dtLessThan is stored only as a short date, with no UTC counterpart column.
                    targetRow[Messages.cbo()] = lessThanDate.ToShortDateString();
                    if (altRow)
                    {
                        // For an alternate row, dateVal goes straight into cbp, and numericValue
                        // and labelText are not used.
                        targetRow[Messages.cbp()] = dateText;
                    }
                    else
                    {
                        // sizeValue is a double while cbq was declared int, so the DataRow
                        // converts it to the column's type on assignment; a value that cannot be
                        // converted throws and is logged.
                        targetRow[Messages.cbq()] = sizeValue;
                        // A label of two or more characters loses its first character, so a
                        // five-character label is stored as its last four; an empty, null or
                        // one-character label is assigned as passed.
                        if (!string.IsNullOrEmpty(labelValue) && labelValue.Length >= 2)
                        {
                            targetRow[Messages.cbr()] = labelValue.Substring(1);
                        }
                        else
                        {
                            targetRow[Messages.cbr()] = labelValue;
                        }
                        string displayLabel = dateText;
                        // dateText is cut at the last bkq marker, dropping everything from that
                        // marker on: with markers at index 3 and 8, the first eight characters
                        // remain. Text without the marker is kept whole; a null dateText throws
                        // here and is logged.
                        if (displayLabel.IndexOf(Messages.bkq()) > -1)
                        {
                            displayLabel = displayLabel.Substring(0, displayLabel.LastIndexOf(Messages.bkq()));
                        }
                        // cbs holds the shortened text and cbt the full dateText, so the two
                        // columns differ only when a bkq marker was found.
                        targetRow[Messages.cbs()] = displayLabel;
                        targetRow[Messages.cbt()] = dateText;
                    }
                }
                catch (Exception ex)
                {
                    // Logged under cbu; columns written before the failure keep their new values.
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben()
                                , Messages.cbu(), ex.Message);
                }
            }

            // The same row object is returned whether or not the writes succeeded.
            return targetRow;
        }
    }
}
