/*
 * Evaluates update and delete rules for each item, writes the task's activity log files and builds
 * the library settings dataset for a TaskRunnerCore run. FillRuleRow copies an item's field values
 * into the shared _metadataRuleRow. lh or li then place that one row in RuleConditionTable and run
 * a filter over it, so a rule holds only when Select returns exactly that row.
 * CreateTaskActivityPersistance opens the writers gj, gk and gl that WriteItemResult,
 * WriteFailureFileRow and lq append to; CloseTaskActivityPersistance flushes and releases them
 * without null checks, so it expects a successful open first. WriteItemResult passes failed
 * results to IncrementErrorCount, whose run count aws reads, and the awv setter turns processed
 * and total counts into currentStepPercent for UpdateImportProcessUI. lt creates the
 * LibrarySettings dataset whose tables lu and FgEbh fill, looking rows up by each list's full URL.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text;
using System.Xml;

namespace ListUpdaterEngine
{   
    /// <summary>
    /// Defines the information and methods required for processing a single item in a task.
    /// </summary>
    public partial class TaskRunnerCore : d, __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// Copies the field values of the item into the row used for rule evaluation
        /// </summary>
        private void FillRuleRow(RemoteSiteModel.ExportItem e)
        {
            DateTime tempDate = DateTime.MinValue;

            // Nothing is filled unless ge or ZISES is true; in that case the method returns at
            // once and _metadataRuleRow keeps whatever values it already held.
            if (ge || ZISES)
            {
                try
                {
                    if (RuleConditionTable != null)
                    {
                        // The row is created once from RuleConditionTable's schema and reused for
                        // every item, so each call only overwrites the columns it reaches; any
                        // column not written here keeps the value left by the previous item.
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = RuleConditionTable.NewRow();
                        }

                        // When the item has no property collection, no column is written and an
                        // entry with the item's full URL is logged, so the rule is later evaluated
                        // against the previous item's values.
                        if (e.GetListItemProperties() != null)
                        {
                            // Each field that passes q4CKF() and is not the one named by u.xn() is
                            // written to the column named by its internal name plus u.xp(); the
                            // branch is picked by comparing the field type name with u.xo(),
                            // u.xq(), u.xr() and u.xt() in that order.
                            foreach (RemoteSiteModel.RemoteListField f in _destinationList.GetListFields())
                            {
                                if (f.q4CKF())
                                {
                                    if (f.GetInternalName() != u.xn())
                                    {
                                        if (f.GetFieldTypeName() == u.xo())
                                        {
                                            // The text is read as UTC with the invariant culture.
                                            // It is then moved back by _destinationList.b3xyB() minutes and cut
                                            // to a short date string in the current culture. For
                                            // example, 2020-03-01T00:30:00Z with a value of 60
                                            // gives 2020-02-29 23:30, which is stored as the date
                                            // 29 Feb.
                                            if (DateTime.TryParse(e.GetListItemProperties()[f.GetInternalName()].ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal,
                                                            out tempDate))
                                            {
                                                _metadataRuleRow[f.GetInternalName() + u.xp()] = (tempDate.AddMinutes(-_destinationList.b3xyB())).ToShortDateString();
                                            }
                                            else
                                            {
                                                // Unlike the success branch, which stores a string,
                                                // a text that can't be parsed stores
                                                // DateTime.MinValue itself, and the column's data
                                                // type decides how that value is kept.
                                                _metadataRuleRow[f.GetInternalName() + u.xp()] = DateTime.MinValue;
                                            }
                                        }
                                        else if (f.GetFieldTypeName() == u.xq())
                                        {
                                            // An empty text stores 0. A non-empty text that is not
                                            // a number in the current culture makes double.Parse
                                            // throw, which leaves the loop for the catch below, so
                                            // the fields after this one keep their old values.
                                            if (!String.IsNullOrEmpty(e.GetListItemProperties()[f.GetInternalName()].ToString()))
                                            {
                                                // The text is parsed as a double in the current
                                                // culture, so a fractional part is kept.
                                                _metadataRuleRow[f.GetInternalName() + u.xp()] = double.Parse(e.GetListItemProperties()[f.GetInternalName()].ToString());
                                            }
                                            else
                                            {
                                                _metadataRuleRow[f.GetInternalName() + u.xp()] = 0;
                                            }
                                        }
                                        else if (f.GetFieldTypeName() == u.xr())
                                        {
                                            // Parsed the same way as the u.xq() branch; an empty
                                            // text stores 0d.
                                            if (!String.IsNullOrEmpty(e.GetListItemProperties()[f.GetInternalName()].ToString()))
                                            {
                                                _metadataRuleRow[f.GetInternalName() + u.xp()] = double.Parse(e.GetListItemProperties()[f.GetInternalName()].ToString());
                                            }
                                            else
                                            {
                                                _metadataRuleRow[f.GetInternalName() + u.xp()] = 0d;
                                            }
                                        }
                                        else if (f.GetFieldTypeName() == u.xt())
                                        {
                                            // This branch gives one of three values: an empty text
                                            // stores an empty string, a text equal to u.vr()
                                            // stores u.xu(), and any other text stores u.xv().
                                            if (!String.IsNullOrEmpty(e.GetListItemProperties()[f.GetInternalName()].ToString()))
                                            {
                                                if (e.GetListItemProperties()[f.GetInternalName()].ToString() == u.vr())
                                                {
                                                    _metadataRuleRow[f.GetInternalName() + u.xp()] = u.xu();
                                                }
                                                else
                                                {
                                                    _metadataRuleRow[f.GetInternalName() + u.xp()] = u.xv();
                                                }
                                            }
                                            else
                                            {
                                                _metadataRuleRow[f.GetInternalName() + u.xp()] = "";
                                            }
                                        }
                                        else
                                        {
                                            // Every other field type is stored as the property
                                            // value's raw text, with no parsing.
                                            _metadataRuleRow[f.GetInternalName() + u.xp()] = e.GetListItemProperties()[f.GetInternalName()].ToString();
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.xw(), e.GetFullUrl(), u.xx());
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any exception, including a failed number parse, stops the loop at that
                    // field: fields written earlier keep their new values and later ones keep the
                    // previous item's values, and the error is logged with the item's URL.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.xw(), (e.GetFullUrl() + u.vz() + ex.Message));
                }
            }
        }

        /// <summary>
        /// Evaluates the update or delete rule against the values of the current item
        /// </summary>
        private MetadataRuleValidationResult lh(out string message)
        {
            // ErrorOccurred with an empty message is also what the caller gets when
            // RuleConditionTable is null, when the needed filter string is empty, or when gc
            // matches none of the handled options.
            MetadataRuleValidationResult result = MetadataRuleValidationResult.ErrorOccurred;
            message = "";

            if (RuleConditionTable != null)
            {
                try
                {
                    // The table is cleared and only the current item's row is added, so Select can
                    // match at most that one row; a result of exactly one row means the item meets
                    // the filter. With _metadataRuleRow null the table stays empty and any filter
                    // gives NotSatisfied.
                    RuleConditionTable.Rows.Clear();
                    if (_metadataRuleRow != null)
                    {
                        RuleConditionTable.Rows.Add(_metadataRuleRow);
                        _metadataRuleRow.AcceptChanges();
                    }
                    // When _taskType equals u.º(), gc picks the filter: 0 or UpdateAll evaluates
                    // gg and Delete evaluates deleteRuleFilter. Any other gc leaves the result at
                    // ErrorOccurred.
                    if (_taskType == u.º())
                    {
                        if((gc == 0) || (gc == ItemActionOptions.UpdateAll))
                        {
                            // An empty gg skips evaluation, so the result stays ErrorOccurred
                            // rather than NotSatisfied.
                            if (gg != string.Empty)
                            {

                                DataRow[] drs = RuleConditionTable.Select(gg);

                                if (drs != null && drs.Length == 1)
                                {
                                    result = MetadataRuleValidationResult.Satisfied;
                                }
                                else
                                {
                                    result = MetadataRuleValidationResult.NotSatisfied;
                                }
                            }
                           
                        }
                        else if (gc == ItemActionOptions.Delete)
                        {
                            // An empty deleteRuleFilter likewise leaves the result at
                            // ErrorOccurred.
                            if (deleteRuleFilter != string.Empty)
                            {
                                DataRow[] drs = RuleConditionTable.Select(deleteRuleFilter);

                                if (drs != null && drs.Length == 1)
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
                    else
                    {
                        // For any other task type gc and deleteRuleFilter are not consulted; only
                        // the update filter path below is taken.
                        if (gg != string.Empty)
                        {
                            DataRow[] drs;
                            // When qyHdm is set, the expression in rowFilter is evaluated instead.
                            // The guard above still checks only gg.
                            if (qyHdm)
                            {
                                drs = RuleConditionTable.Select(rowFilter);
                            }
                            else
                            {
                                drs = RuleConditionTable.Select(gg);
                            }

                            // For example, if the filter's condition holds for the item's values,
                            // Select returns the single row and the result is Satisfied; if it
                            // fails, an empty array gives NotSatisfied.
                            if (drs != null && drs.Length == 1)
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
                catch (Exception ex)
                {
                    // A malformed filter expression or a value that can't be compared with a
                    // column's type throws from Select and lands here; the caller gets u.xk()
                    // followed by the exception text.
                    result = MetadataRuleValidationResult.ErrorOccurred;
                    message = (u.xk() + ex.Message);
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.xm(), ex.Message, gg);
                }
            }
            return result;
        }

        /// <summary>
        /// Evaluates only the delete rule against the values of the current item
        /// </summary>
        private MetadataRuleValidationResult li(out string message)
        {
            // Follows the same steps as lh, but only deleteRuleFilter is evaluated and only when
            // _taskType equals u.º(); any other task type, or an empty deleteRuleFilter, returns
            // ErrorOccurred with an empty message.
            MetadataRuleValidationResult result = MetadataRuleValidationResult.ErrorOccurred;
            message = "";

            if (RuleConditionTable != null)
            {
                try
                {
                    // Re-adding the current row to an emptied table keeps the match count at zero
                    // or one, as in lh.
                    RuleConditionTable.Rows.Clear();
                    if (_metadataRuleRow != null)
                    {
                        RuleConditionTable.Rows.Add(_metadataRuleRow);
                        _metadataRuleRow.AcceptChanges();
                    }
                    if (_taskType == u.º())
                    {
                        if (deleteRuleFilter != string.Empty)
                        {
                            DataRow[] drs = RuleConditionTable.Select(deleteRuleFilter);

                            if (drs != null && drs.Length == 1)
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
                catch (Exception ex)
                {
                    result = MetadataRuleValidationResult.ErrorOccurred;
                    message = (u.xk() + ex.Message);
                    // Logged with u.xl() as the second argument, where lh uses u.xm().
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.xl(), ex.Message, gg);
                }
            }
            return result;
        }

        /// <summary>
        /// Finds the library field that matches the given destination field name
        /// </summary>
        private RemoteSiteModel.RemoteListField lj(string destinationField)
        {
            // The result is null when _destinationList is null, when no field matches, or when the
            // outer block throws.
            RemoteSiteModel.RemoteListField cabField = null;

            try
            {
                if (_destinationList != null)
                {
                    foreach (RemoteSiteModel.RemoteListField item in _destinationList.GetListFields())
                    {
                        try
                        {
                            // A field matches if its display name equals destinationField with
                            // surrounding whitespace removed, ignoring case, or if its display
                            // name with u.xg() replaced by u.xh() equals the untrimmed
                            // destinationField; the first match ends the loop. A null
                            // destinationField throws on Trim, so each field is logged and null is
                            // returned.
                            if ((String.Compare(item.GetDisplayName(), destinationField.Trim(), true, CultureInfo.InvariantCulture) == 0) ||
                                (String.Compare(item.GetDisplayName().Replace(u.xg(), u.xh()), destinationField, true, CultureInfo.InvariantCulture) == 0))
                            {
                                cabField = item;
                                break;
                            }

                        }
                        catch (Exception exx)
                        {
                            // An exception on one field is logged and the loop goes on, so a later
                            // field can still match.
                            cabField = null;
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.xi(), u.xj(), exx.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                cabField = null;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.xi(), ex.Message);
            }
            return cabField;
        }

        /// <summary>
        /// Event source used to report the progress of the task
        /// </summary>
        public __nd696e69bc17857f94b8e2375.ExportEventSource TaskRunnerEventSource
        {
            get
            {
                return _eventSource;
            }
        }

        /// <summary>
        /// Result of the export process
        /// </summary>
        public Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResult awr
        {
            get
            {
                // After CloseTaskActivityPersistance go is null, so this returns null from then
                // on.
                return go;
            }
        }

        /// <summary>
        /// Creates the activity log folder and the progress, failure and problematic item files
        /// </summary>
        /// <returns></returns>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            bool result = false;
            try
            {
                // The folder path and the _taskRunUpdationPath path are both built from the given log path by
                // appending fixed suffixes.
                taskLogFolder = activityLogPath + u.wv();
                _taskRunUpdationPath = activityLogPath + u.ww();
                
                // Directory.CreateDirectory also creates any missing parent folders of
                // taskLogFolder.
                if (!Directory.Exists(taskLogFolder))
                {
                    Directory.CreateDirectory(taskLogFolder);
                }

                // An empty list delimiter falls back to u.Β(). WriteItemResult,
                // WriteFailureFileRow and lq repeat this lookup on every call, so rows use the
                // same delimiter as the headers only while the setting stays the same.
                string delimiter = __nd696e69bc17857f94b8e2375.MVAtg.GetListDelimiter();
                if (delimiter == string.Empty)
                {
                    delimiter = u.Β();
                }

                // The file is overwritten, not appended, and written as UTF-16. The header has
                // eight columns, in the same order as the values written in WriteItemResult and WriteFailureFileRow.
                gj = new StreamWriter(taskLogFolder + u.wx(), false, Encoding.Unicode);
                gj.WriteLine((TextUtilities.FilterQuoter.sfiqp(u.wy()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.О()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.wz()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.xa())
                            + delimiter + TextUtilities.FilterQuoter.sfiqp(u.Ы()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.xb()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.ts()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.xc())));
                gj.Flush();

                // The failure file gets the same eight-column header as the progress file, so its
                // rows line up with the progress rows.
                gk = new StreamWriter(taskLogFolder + u.xd(), false, Encoding.Unicode);
                gk.WriteLine((TextUtilities.FilterQuoter.sfiqp(u.wy()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.О()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.wz()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.xa())
                               + delimiter + TextUtilities.FilterQuoter.sfiqp(u.Ы()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.xb()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.ts()) + delimiter + TextUtilities.FilterQuoter.sfiqp(u.xc())));
                gk.Flush();

                // The problematic items file starts with no header; setting gn to true makes lq
                // write one from the columns of the first row it receives.
                gl = new StreamWriter(taskLogFolder + u.xe(), false, Encoding.Unicode);
                
                gn = true;
                gl.Flush();
                result = true;
            }
            catch (Exception ex)
            {
                // On any failure the method returns false, and writers opened before the failure
                // stay assigned to their fields.
                result = false;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.wn(), u.xf(), ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Flushes and closes the activity files and releases the resources of the task.
        /// </summary>
        /// <returns></returns>
        public bool CloseTaskActivityPersistance()
        {
            // Each writer is flushed, closed, disposed and set to null, in the order gj, gk, gl.
            // With no null check or try block, a writer that was never opened throws here and the
            // later resources are not released.
            gj.Flush();
            gj.Close();
            gj.Dispose();
            gj = null;

            gk.Flush();
            gk.Close();
            gk.Dispose();
            gk = null;

            gl.Flush();
            gl.Close();
            gl.Dispose();
            gl = null;

            // After this, WriteItemResult, WriteFailureFileRow and lq write nothing because they
            // test their writer for null, and awr returns null because go is released.
            ZKG82Z = null;
            trackTable.Dispose();
            trackTable = null;

            go.Dispose();
            go = null;

            // Returns true whenever it finishes; any failure surfaces as an exception instead of
            // false.
            return true;
        }

        /// <summary>
        /// False once the same error has occurred 1000 times in a row, otherwise true.
        /// </summary>
        public bool aws
        {
            get
            {
                // gr holds the result number that IncrementErrorCount last started counting; when
                // the current ResultNumber differs, the run is already broken and the property
                // gives true.
                if (gr == ResultNumber)
                {
                    // sameErrorCount is 0 at the first occurrence of an error and goes up by one on each
                    // repeat. So this turns false on the 1001st consecutive occurrence of the same
                    // error.
                    if (sameErrorCount >= 1000)
                    {
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
                else
                {
                    return true;
                }

            }
        }

        /// <summary>
        /// Counts how often the same error has occurred in a row.
        /// </summary>
        public void IncrementErrorCount()
        {
            try
            {
                // Only errors listed in _taskSettings.ErrorNumbers are counted, and only while
                // _taskSettings.Metadata.CountAsError holds. Any other result restarts the count at this
                // error.
                if (_taskSettings.ErrorNumbers.Contains(ResultNumber))
                {
                    // For example, with -3 listed in ErrorNumbers and CountAsError true, the first
                    // -3 sets gr to -3 and the count to 0, and each later -3 adds one. With
                    // CountAsError false, every -3 takes the else path and resets the count to 0,
                    // so aws stays true.
                    if (gr == ResultNumber && _taskSettings.Metadata.CountAsError)
                    {
                        sameErrorCount++;
                    }
                    else
                    {
                        sameErrorCount = 0;
                        gr = ResultNumber;
                    }
                }
                else
                {
                    sameErrorCount = 0;
                    gr = ResultNumber;
                }

            }
            catch (Exception ex)
            {
                // If _taskSettings or its members throw, the error is logged and both gr and
                // sameErrorCount keep their earlier values.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.wn(), u.wu(), ex.Message);
            }
        }

        /// <summary>
        /// Exposes gm read-only; it has no setter, so its value changes only where gm is assigned.
        /// </summary>
        public bool awt
        {
            get
            {
                return gm;
            }
        }

        /// <summary>
        /// Total number of docs
        /// </summary>
        public double awu
        {
            get
            {
                // Serves as the divisor for awv's percentage; setting it does not recompute
                // currentStepPercent, which changes only when awv is set, so awu should be set
                // before awv.
                return hcWduZ;
            }
            set
            {
                hcWduZ = value;
            }
        }

        /// <summary>
        /// Processed docs; also updates the progress percentage
        /// </summary>
        public double awv
        {
            get
            {
                return gs;
            }
            set
            {
                gs = value;
                try
                {
                    // For example, awv 1 with awu 4 gives Math.Round(0.25, 2) times 100, so 25. A
                    // negative awv, an awv above awu, or an awu of 0 all set the percentage to
                    // 100.
                    if ((awv >= 0) && (awv <= awu) && (awu > 0))
                    {
                        currentStepPercent = (int)(Math.Round(awv / awu, 2) * 100);
                    }
                    else
                    {
                        currentStepPercent = 100;
                    }
                }
                catch (Exception)
                {
                    currentStepPercent = 0;
                }
            }
        }

        /// <summary>
        /// Writes the result of the current item to the progress file and records it as failed when it did not succeed.
        /// </summary>
        private void WriteItemResult()
        {
            try
            {
                string Delimiter = __nd696e69bc17857f94b8e2375.MVAtg.GetListDelimiter();
                if (Delimiter == string.Empty)
                {
                    Delimiter = u.Β();
                }

                // Nothing is written or counted while gj is null, which is the case before
                // CreateTaskActivityPersistance succeeds and after CloseTaskActivityPersistance.
                if (gj != null)
                {
                    // u.wq() is used as the format string, with Delimiter as its first argument
                    // and the eight column values after it: hb, _actionDestination, hd,
                    // ResultNumber, ResultRemarks, ha, he and hf.
                    gj.WriteLine(u.wq(), Delimiter, TextUtilities.FilterQuoter.sfiqp(hb), TextUtilities.FilterQuoter.sfiqp(_actionDestination),
                        TextUtilities.FilterQuoter.sfiqp(hd), TextUtilities.FilterQuoter.sfiqp(ResultNumber), TextUtilities.FilterQuoter.sfiqp(ResultRemarks),  
                        TextUtilities.FilterQuoter.sfiqp(ha), TextUtilities.FilterQuoter.sfiqp(he), TextUtilities.FilterQuoter.sfiqp(hf));
                    // Flushing after each row puts it in the file before the next item is
                    // processed.
                    gj.Flush();

                    // A row counts as failed when ResultNumber is negative or ResultRemarks is not
                    // empty, so a positive result that carries a remark still counts as a failure.
                    if ((ResultNumber < 0) || (ResultRemarks != string.Empty))
                    {
                        failedCount++;
                        taskErrorCount++;

                        // WriteFailureFileRow reads the same fields as the row just written, so it
                        // runs before lw() and IncrementErrorCount are called.
                        WriteFailureFileRow();

                        lw();

                        IncrementErrorCount();
                    }

                    // Every written item, successful or not, resets updateResult to Incomplete. ha
                    // holds u.ws() only while lx() runs; then ha and ResultRemarks are cleared so
                    // the next item starts with empty text.
                    updateResult = TaskRunnerCore.UpdateResult.Incomplete;

                    ha = u.ws();
                    lx();

                    ha = string.Empty;
                    ResultRemarks = string.Empty;
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.wn(), u.wt(), ex.Message);
            }
        }

        /// <summary>
        /// Writes the result of the current item to the failure file
        /// </summary>
        private void WriteFailureFileRow()
        {
            try
            {
                string Delimiter = __nd696e69bc17857f94b8e2375.MVAtg.GetListDelimiter();
                if (Delimiter == string.Empty)
                {
                    Delimiter = u.Β();
                }

                // Writes the same eight values in the same format as the progress row, and nothing
                // at all while gk is null.
                if (gk != null)
                {
                    gk.WriteLine(u.wq(), Delimiter, TextUtilities.FilterQuoter.sfiqp(hb), TextUtilities.FilterQuoter.sfiqp(_actionDestination),
                        TextUtilities.FilterQuoter.sfiqp(hd), TextUtilities.FilterQuoter.sfiqp(ResultNumber), TextUtilities.FilterQuoter.sfiqp(ResultRemarks), 
                        TextUtilities.FilterQuoter.sfiqp(ha), TextUtilities.FilterQuoter.sfiqp(he), TextUtilities.FilterQuoter.sfiqp(hf));
                    gk.Flush();
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.wn(), u.wr(), ex.Message);
            }
        }

        /// <summary>
        /// Writes a problematic row and its exception message to the problematic items file; the column header is written once
        /// </summary>
        /// <param name="dr"></param>
        /// <param name="exceptionMsg"></param>
        private void lq(DataRow dr, string exceptionMsg)
        {
            try
            {
                string Delimiter = __nd696e69bc17857f94b8e2375.MVAtg.GetListDelimiter();
                if (Delimiter == string.Empty)
                {
                    Delimiter = u.Β();
                }

                // A row is written only while gl is open and dr is not null; otherwise the call
                // does nothing.
                if (gl != null && dr != null)
                {
                    // On the first row after CreateTaskActivityPersistance, gn is true, so the
                    // names of dr's table columns plus a last u.Ы() column are written once and gn
                    // is cleared. Rows from a table with other columns later go under this first
                    // header.
                    if (gn)
                    {
                        foreach (DataColumn dc in dr.Table.Columns)
                        {
                            gl.Write(TextUtilities.FilterQuoter.sfiqp(dc.ColumnName) + Delimiter);
                        }
                        gl.WriteLine(TextUtilities.FilterQuoter.sfiqp(u.Ы()));

                        gn = false;
                    }

                    // Each value is followed by the delimiter and the exception message ends the
                    // line, so every row has one more field than dr has columns, matching the
                    // header.
                    foreach (DataColumn dc in dr.Table.Columns)
                    {
                        gl.Write(TextUtilities.FilterQuoter.sfiqp(dr[dc]) + Delimiter);
                    }

                    gl.WriteLine(TextUtilities.FilterQuoter.sfiqp(exceptionMsg));
                    gl.Flush();
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.wn(), u.wp(), ex.Message);
            }
        }

        /// <summary>
        /// Resets the counters and the state of the current item.
        /// </summary>
        private void lr()
        {
            // Zeroes the per-item counters and clears the result texts. taskErrorCount and
            // sameErrorCount are not reset here, so they keep counting across items while
            // failedCount starts again from zero.
            totalSize = 0d;
            hg = 0d;
            handledItemCount = 0;
            WgTMFZ = 0;
            hh = 0;
            hi = 0;
            hj = 0;
            hk = 0;
            hl = 0;
            overwrittenCount = 0;
            hm = 0;
            hn = 0;
            ho = 0;
            failedCount = 0;
            updateResult = TaskRunnerCore.UpdateResult.Incomplete;
            ResultRemarks = "";
            ha = "";
            // hb is stamped with local time, as A0qkz also does.
            hb = DateTime.Now;
        }

        /// <summary>
        /// Calculate percentage of the progress done and report it.
        /// </summary>
        private void UpdateImportProcessUI()
        {
            string activity = "";
            try
            {
                // When _canIncludeInOverallProgress is false, progressPercentage keeps its last
                // value and only the step percentage moves in the report.
                if (_canIncludeInOverallProgress)
                {
                    // Overall progress equals the completed share plus this step's percentage
                    // divided by _importSourceCount. For example, with percentPerStep 2, _importSourceIndex 25, currentStepPercent 50 and _importSourceCount 4, the
                    // result is 62.5, which is reported as 62.
                    progressPercentage = percentPerStep * _importSourceIndex + (currentStepPercent / (double)_importSourceCount);
                }
                activity = _actionSource;
                // currentStepPercent comes from the awv setter, so awv must be set before this
                // call for the step value to be current; the overall value is truncated by the int
                // cast.
                _eventSource.OnTaskRunnerStatusUpdate(_actionName, activity, _actionDestination, currentStepPercent, (int)progressPercentage);
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.wn(), u.wo(), ex.Message);
            }
        }

        /// <summary>
        /// Sets the location and the name of the given item for use in columns and rule evaluation. 
        /// </summary>
        private void ls(RemoteConnection.__n9d3725be7786878e408922eb e)
        {
            // For a null item the error is logged and he and hf are cleared, but hd keeps its
            // earlier value.
            if (e != null)
            {
                try
                {
                    // he and hf are cleared first, so an item whose type matches none of the three
                    // branches ends with both empty; hd changes only for the list's root folder.
                    he = string.Empty;
                    hf = string.Empty;

                    // The checks compare exact types, so an instance of a type derived from
                    // LibraryFolder, DocumentRecord or ExportItem matches no branch.
                    if (typeof(RemoteSiteModel.LibraryFolder).Equals(e.GetType()))
                    {
                        RemoteSiteModel.LibraryFolder sitem = e as RemoteSiteModel.LibraryFolder;
                        // The library's own root item takes its location, name and hd from _destinationList
                        // instead of from item values.
                        if (sitem.Equals(_destinationList.GetRootFolder()))
                        {
                            he = _destinationList.GetWeb().GetObjectUrl();
                            hf = _destinationList.BYp5WZ();
                            hd = _destinationList.GetObjectVersion().ToString();
                        }
                        else
                        {
                            he = sitem.__nd8854e557838932bfe799d76().GetFullUrl();

                            // When gb names a property, hf takes that property's text. If gb is
                            // blank, the item has no properties or the value is empty, hf falls
                            // back to RpBinZ(). A null gb or a lookup that throws is caught below
                            // with the fallback skipped, leaving hf empty.
                            if (!string.IsNullOrEmpty(gb.Trim()))
                            {
                                hf = sitem.GetListItemProperties() != null ? sitem.GetListItemProperties()[gb].ToString() : string.Empty;
                            }

                            if (string.IsNullOrEmpty(hf))
                            {
                                hf = sitem.RpBinZ();
                            }
                        }
                    }
                    else if (typeof(RemoteSiteModel.DocumentRecord).Equals(e.GetType()))
                    {
                        // Uses the same location and name rules as a folder that is not the root;
                        // a DocumentRecord has no root case.
                        RemoteSiteModel.DocumentRecord ditem = e as RemoteSiteModel.DocumentRecord;

                        he = ditem.__nd8854e557838932bfe799d76().GetFullUrl();

                        if (!string.IsNullOrEmpty(gb.Trim()))
                        {
                            hf = ditem.GetListItemProperties() != null ? ditem.GetListItemProperties()[gb].ToString() : string.Empty;
                        }

                        if (string.IsNullOrEmpty(hf))
                        {
                            hf = ditem.RpBinZ();
                        }

                    }
                    else if (typeof(RemoteSiteModel.ExportItem).Equals(e.GetType()))
                    {
                        // Same rules again for an ExportItem: location from the parent object's
                        // full URL, name from gb or RpBinZ().
                        RemoteSiteModel.ExportItem oitem = e as RemoteSiteModel.ExportItem;

                        he = oitem.__nd8854e557838932bfe799d76().GetFullUrl();

                        if (!string.IsNullOrEmpty(gb.Trim()))
                        {
                            hf = oitem.GetListItemProperties() != null ? oitem.GetListItemProperties()[gb].ToString() : string.Empty;
                        }

                        if (string.IsNullOrEmpty(hf))
                        {
                            hf = oitem.RpBinZ();
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.wl(), ex.Message, gb);
                }
            }
            else
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.wl(), u.wm());
                he = string.Empty;
                hf = string.Empty;
            }
        }
        
        /// <summary>
        /// Library settings of the task
        /// </summary>
        public Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings aww { get { return logDataSet; } }

        /// <summary>
        /// Create empty library settings
        /// </summary>
        private void lt()
        {
            // The table fields below point into the new dataset, so they must be refreshed
            // whenever logDataSet is replaced.
            logDataSet = new Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings();

            gt = logDataSet.ExportLibraryPair;
            libraryTable = logDataSet.Library;
            _associatedFieldTable = logDataSet.AssociatedField;
            lOsF0Z = logDataSet.ContentType;
            gu = logDataSet.LibraryColumn;
            gv = logDataSet.ExternalContentType;
        }

        /// <summary>
        /// Updates the field definitions of the list with the collected values through the list web service
        /// </summary>
        private void UpdateListFieldDefinitions(eVnf1Z e, ICredentials cred)
        {
            Pelvera.DocKIT.AllList.Updating.ListManagement.Lists listWebService = null;
            XmlDocument xDoc = null;
            XmlNode updates = null;

            try
            {
                // Nothing is sent when e is null or e.awe has no keys. Each key is a field and its
                // value is the StringCollection of new values for that field.
                if ((e != null) && (e.awe.Keys.Count > 0))
                {
                    listWebService = new Pelvera.DocKIT.AllList.Updating.ListManagement.Lists();
                    // The service address is the web's URL plus u.vt(), and the request uses the
                    // given credentials.
                    listWebService.Url = e.avz.GetWeb().GetObjectUrl() + u.vt();
                    listWebService.Credentials = cred;

                    xDoc = new System.Xml.XmlDocument();
                    updates = xDoc.CreateNode(System.Xml.XmlNodeType.Element, u.vu(), "");
                    StringBuilder batch = new StringBuilder();

                    // id numbers each field's part of the batch starting at 1 and grows only for
                    // fields that pass the check below, so skipped fields leave no gaps.
                    int id = 1;
                    foreach (RemoteSiteModel.RemoteListField fieldItem in e.awe.Keys)
                    {
                        if (fieldItem.__needd011ebe1309f823169751())
                        {
                            StringCollection stringCollection = e.awe[fieldItem];
                            batch.Append((u.vv() + (id++) + u.vw()));
                            // Vkdgi() supplies the field's current XML; each of its attributes is
                            // copied into the batch as name and value, the value passed through
                            // Quotes.
                            XmlElement field = fieldItem.Vkdgi();
                            batch.Append(u.vx());


                            foreach (XmlAttribute attribute in field.Attributes)
                            {
                                batch.Append((attribute.Name + u.vy()
                                    + TextUtilities.FilterQuoter.Quotes(attribute.Value) + u.vz()));
                            }

                            batch.Append(u.wa());
                            batch.Append(u.wb());
                            // Each new value is HTML-encoded before it enters the batch, so
                            // characters such as < and & don't break the XML parsed when InnerXml
                            // is set.
                            foreach (string _new in stringCollection)
                            {
                                batch.Append(u.wc() + System.Web.HttpUtility.HtmlEncode(_new) + u.wd());
                            }

                            batch.Append(u.we());
                            // The child element named by u.wf() is carried over as encoded text
                            // when the field's XML has one; without it that part is left out.
                            XmlElement oldValues = field[u.wf()];

                            if (oldValues != null)
                            {
                                batch.Append((u.wg() + System.Web.HttpUtility.HtmlEncode(oldValues.InnerText) + u.wh()));
                            }

                            batch.Append(u.wi());
                            batch.Append(u.wj());
                        }
                    }

                    // If no field passed the check, the batch is empty and no request is made.
                    if (batch.Length > 0)
                    {

                        // Setting InnerXml parses the batch, so malformed text throws an
                        // XmlException that the general catch logs.
                        updates.InnerXml = batch.ToString();
                        // The list's id and version number are passed as strings along with the
                        // update node.
                        listWebService.UpdateList(e.avz.GetObjectId().ToString(), null, null, updates, null, e.avz.GetObjectVersion().ToString());
                    }
                }
            }
            catch (System.Web.Services.Protocols.SoapException soapEx)
            {
                // A SOAP fault is logged with its Detail text when present, otherwise with its
                // message.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.wk(), soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message);
            }
            catch (System.Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.wk(), ex.Message);
            }
            finally
            {
                // The service proxy is disposed whether the request succeeded, failed or was never
                // made.
                if (listWebService != null)
                {
                    listWebService.Dispose();
                    listWebService = null;
                }

                xDoc = null;
                updates = null;
            }
        }

        /// <summary>
        /// Records a failed rule for the given source as the result of an item
        /// </summary>
        /// <param name="sourceString"></param>
        /// <param name="col"></param>
        /// <param name="rulefailedString"></param>
        private void A0qkz(string sourceString, string col, string rulefailedString)
        {
            // The value -5 is negative, so WriteItemResult always treats this as a failure and writes it to
            // the failure file.
            ResultNumber = -5;
            // hb is stamped with the time, hc set to u.vr(), and hd and ResultRemarks cleared, so
            // the row carries only the failure text in ha.
            hb = DateTime.Now;
            hc = u.vr();

            _actionDestination = sourceString;
            hd = "";

            ResultRemarks = "";

            // An empty rulefailedString makes ha from the u.vs() format with col inserted; any
            // other text is used as it is.
            if (rulefailedString == string.Empty)
            {
                ha = string.Format(u.vs(), col);
            }
            else
            {
                ha = rulefailedString;
            }

            // WriteItemResult writes the row, counts it as failed because ResultNumber is -5, and
            // then clears ha and ResultRemarks again.
            WriteItemResult();
        }

        /// <summary>
        /// Adds the library to the library settings if it is not available
        /// </summary>
        private void lu(RemoteSiteModel.SiteList e)
        {

            Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings.LibraryRow librowItem = null;
            try
            {
                // Find looks the row up by the list's full URL as the primary key value, so a list
                // is added at most once per dataset.
                librowItem = libraryTable.Rows.Find(new object[] { e.GetFullUrl() }) as Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings.LibraryRow;

                if (librowItem == null)
                {
                    librowItem = libraryTable.AddLibraryRow(e.GetFullUrl(), e.__n9adad7cd7c18e76640cc5020(),
                        e.__ne8c9393ff2519c6b3e0ef511(), e.rlHaW(), e.__n1c5b1d8e326d96069b1abf1a(), e.__n44743630dc4ac83e8f128480().ToString(), e.gZyGOZ(), awl);

                    // The first content type is added with true and all later ones with false, so
                    // only one content type row per library carries that flag.
                    bool isfirstItem = true;
                    foreach (RemoteSiteModel.ContentTypeInfo rc in e.GetContentTypes())
                    {
                        lOsF0Z.AddContentTypeRow(librowItem, rc.__ne4a280d20f0fb19bff4121a7, isfirstItem);
                        isfirstItem = false;
                    }

                    foreach (RemoteSiteModel.RemoteListField field in e.GetListFields())
                    {
                        // Only fields that pass q4CKF() are recorded as library columns, which is
                        // the same filter FillRuleRow uses.
                        if (field.q4CKF())
                        {
                            // Each column row records display name, type name, true and whether a
                            // value is required.
                            gu.AddLibraryColumnRow(librowItem, field.GetDisplayName(), field.GetFieldTypeName(), true, field.IsValueRequired());
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.vq(), e.GetFullUrl(), ex.Message);
            }
            finally
            {
                // Changes on libraryTable and lOsF0Z are accepted even after an error, so rows
                // added before the failure are kept.
                libraryTable.AcceptChanges();
                lOsF0Z.AcceptChanges();
                librowItem = null;
            }
        }

        /// <summary>
        /// Adds the export library pair with its associated fields and external content types if it is not available.
        /// </summary>
        private void FgEbh(RemoteSiteModel.SiteList e)
        {

            Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings.ExportLibraryPairRow exLibRow = null;
            try
            {
                // Looked up by the list's full URL. For a pair that already exists, creation is
                // skipped and only the remark and external content type steps below run.
                exLibRow = gt.Rows.Find(new object[] { e.GetFullUrl() }) as Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings.ExportLibraryPairRow;
                if (exLibRow == null)
                {
                    exLibRow = gt.AddExportLibraryPairRow(e.GetFullUrl(), ha);

                    // lu adds the library row only when the pair is created here, not for an
                    // existing pair.
                    lu(e);

                    if (_listCache != null)
                    {
                        // Each column in _listCache.FieldsByColumn becomes an associated field
                        // row; a column mapped to a field records its display name, type, true and
                        // required flag.
                        foreach (DataColumn item in _listCache.FieldsByColumn.Keys)
                        {
                            RemoteSiteModel.RemoteListField cabitem = null;
                            try
                            {
                                cabitem = _listCache.FieldsByColumn[item];
                                if (cabitem != null)
                                {
                                    _associatedFieldTable.AddAssociatedFieldRow(exLibRow, item.ColumnName, u.vn(), cabitem.GetDisplayName(), cabitem.GetFieldTypeName(), true, cabitem.IsValueRequired(), 1);
                                }
                                else
                                {
                                    // Unmapped columns named u.vo() or u.vp(), compared without
                                    // case, are skipped with no row. Any other unmapped column is
                                    // logged as a failed item and added with empty names and false
                                    // flags.
                                    if ((String.Compare(u.vo(), item.ColumnName, true, CultureInfo.InvariantCulture) == 0) || (String.Compare(u.vp(), item.ColumnName, true, CultureInfo.InvariantCulture) == 0))
                                    {
                                        continue;
                                    }

                                    // This logs a failed rule item and overwrites ResultNumber, _actionDestination, hd,
                                    // ha and ResultRemarks for the current item.
                                    A0qkz(e.GetFullUrl(), item.ColumnName, "");
                                    _associatedFieldTable.AddAssociatedFieldRow(exLibRow, item.ColumnName, u.vn(), "", "", false, false, 1);
                                }

                            }
                            catch (Exception exx)
                            {
                                // An error on one column is logged and the loop moves on to the
                                // next column.
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.vq(), exx.Message);
                            }
                            finally
                            {
                                // Changes are accepted after every column, so rows added before a
                                // failing column stay.
                                _associatedFieldTable.AcceptChanges();
                            }

                        }
                    }


                }

                if (exLibRow != null)
                {
                    // The remark is set from ha, which after the loop holds the last failure text
                    // or the text WriteItemResult left.
                    exLibRow.Remarks = ha;
                    exLibRow.AcceptChanges();

                    if (_listCache != null)
                    {
                        foreach (KeyValuePair<string, Pelvera.DocKIT.AllList.Updating.ProcessManagement.ContentTypeSource> cts in _listCache.ContentTypeSources)
                        {
                            // The content type source value is stored as its int value next to its
                            // key.
                            gv.AddExternalContentTypeRow(exLibRow, cts.Key, (int)cts.Value);
                        }
                    }

                    gv.AcceptChanges();
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.vq(), ex.Message);
            }
            finally
            {
                // Changes on gt are accepted even after an error, so a pair row created before the
                // failure is kept.
                gt.AcceptChanges();
                exLibRow = null;
            }
        }
    }
}
