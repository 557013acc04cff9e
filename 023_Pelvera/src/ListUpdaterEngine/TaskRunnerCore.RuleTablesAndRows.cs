/*
 * Prepares a DataTable schema, a single pending row and filter strings for update and delete rules
 * that use an import condition. W1Lgh reads the two flags fy and ZISES, builds RuleConditionTable
 * from the imported column layout plus fourteen fixed columns, and turns the rule lists into
 * filter text in ga and deleteRuleFilter through kl and km, which also set fz.
 * PrepareCustomMetadataRuleTableStructure then adds one column per qualifying destination field,
 * and CheckMetadataRules validates the update rules against those fields and rebuilds ga. For each
 * item, pXiaR clears the table, drops the pending row _metadataRuleRow and resets rowFilter to ga;
 * CopySourceRow, kp, kq and FillRuleRow fill that row, and ko writes the item's dates into
 * rowFilter. The fill methods write columns by name, so they need the schema steps to have run
 * first.
 */
namespace ListUpdaterEngine
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Globalization;
    using System.Text;
    using Pelvera.DocKIT.AllList.Updating.Model;
    using Pelvera.DocKIT.Controls;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.Text;

    public partial class TaskRunnerCore : n, __nd696e69bc17857f94b8e2375.C0mct
    {
        #region BENGN

        /// <summary>
        /// Reads the two import-condition flags, builds RuleConditionTable when either is set, and
        /// then derives the update and delete filter text and fz. The table build and the rule
        /// parsing sit in separate try blocks, so a failure in kl or km is logged under its own
        /// message and leaves the finished table in place.
        /// </summary>
        private void W1Lgh()
        {
            try
            {
                // The two flags are read once here, and CopySourceRow, kp, kq and FillRuleRow all do nothing
                // unless at least one of them is set.
                fy = _taskSettings.UpdateRuleSettings.ApplyImportCondition;
                ZISES = _taskSettings.DeleteRuleSettings.ApplyImportCondition;
                if (fy || ZISES)
                {
                    // The table is built only when an update or delete rule uses the import
                    // condition. If neither does, RuleConditionTable keeps its earlier value and the fill
                    // methods skip it through the same flag check.
                    RuleConditionTable = new DataTable();

                    // With no imported table, RuleConditionTable holds only the fixed columns, so
                    // a positional copy in CopySourceRow would put source values into those fixed
                    // columns.
                    if (ImportedMetadataTable != null)
                    {
                        // Clone copies the column schema of ImportedMetadataTable but none of its rows. The cloned
                        // imported columns come first, ahead of the built-in columns added below.
                        // CopySourceRow relies on this order when it copies a source row by position.
                        RuleConditionTable = ImportedMetadataTable.Clone();

                        foreach (DataColumn dc in RuleConditionTable.Columns)
                        {
                            // The renaming happens before the fixed columns are added. If a
                            // suffixed imported name equals one of them, the Add below throws a
                            // DuplicateNameException, which is logged by the outer catch and skips
                            // the rule parsing.
                            dc.ColumnName = dc.ColumnName + b.y.aun();
                        }
                    }
                    // Fourteen fixed columns follow: four DateTime, one double for asu and nine
                    // strings. kp writes each of them by name, so a name changed here must also be
                    // changed there.
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.asq(), typeof(DateTime)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.ass(), typeof(DateTime)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.asr(), typeof(DateTime)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.ast(), typeof(DateTime)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.asu(), typeof(double)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.asv(), typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.asw(), typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.bcc(), typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.asx(), typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.ata(), typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.asy(), typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.asz(), typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.atb(), typeof(string)));
                    RuleConditionTable.Columns.Add(new DataColumn(b.y.atc(), typeof(string)));

                    #region BENGN

                    // fzUpdate starts true so that, with only delete rules, fz comes from km
                    // alone. With neither rule list, kl and km are not called and fz keeps
                    // whatever value it had before.
                    bool fzUpdate = true;
                    try
                    {
                        if (_taskSettings.metadataRules != null && _taskSettings.metadataRules.Count > 0)
                        {
                            // kl runs before km. Both reset fz, so when both rule lists are
                            // present, the update result is kept and combined with the delete one.
                            kl(_taskSettings.metadataRules);
                            fzUpdate = fz;
                        }

                        if (_taskSettings.deleteRules != null && _taskSettings.deleteRules.Count > 0)
                        {
                            km(_taskSettings.deleteRules);
                            fz = fz && fzUpdate;
                        }
                    }
                    catch (Exception er)
                    {
                        // An error here is logged under auo, apart from table build errors, and
                        // leaves ga, deleteRuleFilter and fz only partly set.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(),
                                b.y.auo(),
                                er.Message);
                    }

                    #endregion BENGN
                }
            }
            catch (Exception er)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(),
                        b.y.aup(),
                        er.Message);
            }
        }

        #endregion BENGN

        #region

        /// <summary>
        /// Joins the update rules' InternalRule texts, each followed by aam(), into ga. fz ends
        /// false when a rule's bracketed name ends with atp() and is not one of the four listed
        /// built-in names, or when the folder content option is Data. A rule with no InternalRule
        /// is turned into text only when its SubRules operator is aud; any other such rule adds
        /// nothing.
        /// </summary>
        private void kl(List<UpdateRules> metadataRules)
        {
            try
            {
                System.Text.StringBuilder sb = new StringBuilder();
                // fz starts true and is only cleared inside the loop, so an empty list leaves it
                // true.
                fz = true;
                foreach (UpdateRules rule in metadataRules)
                {
                    if (!string.IsNullOrEmpty(rule.InternalRule))
                    {
                        sb.Append(rule.InternalRule + b.y.aam());

                        // Only the first open marker and the first close marker count. With the
                        // open marker at index 3 and the close at 10, Substring(4, 6) takes the
                        // six characters between them. A missing open marker makes the slice start
                        // at 0; a missing close marker gives a negative length, which throws and
                        // ends the whole loop through the catch.
                        int openbrackert = rule.InternalRule.IndexOf(b.y.adk());
                        int closebracket = rule.InternalRule.IndexOf(b.y.afm());
                        int length = rule.InternalRule.Length;
                        string stringbtwnbrackets = rule.InternalRule.Substring(openbrackert + 1, closebracket - (openbrackert + 1)).Trim();
                        if (stringbtwnbrackets.EndsWith(b.y.atp(), StringComparison.InvariantCultureIgnoreCase)
                                && stringbtwnbrackets != b.y.asv()
                                && stringbtwnbrackets != b.y.ata()
                                && stringbtwnbrackets != b.y.asu()
                                && stringbtwnbrackets != b.y.asw())
                        {
                            fz = false;
                        }
                    }
                    else
                    {
                        // Because the built text is written back into rule.InternalRule, a later
                        // pass over the same rule objects takes the branch above and does not add
                        // its DateRule again.
                        if (rule.SubRules.Operator == b.y.aud())
                        {
                            var sub_rules = rule.SubRules;
                            if (sub_rules.InternalName == b.y.asq())
                            {
                                // The rule's Value is stored with true for asq and false for asr;
                                // ko later uses that flag to pick the marker pair it searches for
                                // and substitutes.
                                dateRules.Add(new DateRule(sub_rules.Value, true));
                            }
                            else if (sub_rules.InternalName == b.y.asr())
                            {
                                dateRules.Add(new DateRule(sub_rules.Value, false));
                            }

                            // The text is built for any InternalName, not only asq and asr.
                            // CheckMetadataRules later sees this rule as having an InternalRule
                            // with operator aud and requires ImportedMetadataTable to hold a
                            // column named by Value.
                            rule.InternalRule = sub_rules.Relation + b.y.adk() + sub_rules.InternalName + b.y.aul() + StringFormat.Quotes(sub_rules.Value);
                            sb.Append(rule.InternalRule + b.y.aam());
                        }
                    }

                    // The folder option check runs once per rule, so with the option set to Data,
                    // fz ends false whenever the list has at least one rule.
                    fz = fz && (_taskSettings.Metadata.FolderContentTypeOption != MetadataContentTypeOptions.Data);
                    // ga is rewritten after every rule, so if a later rule throws, ga still holds
                    // the text of all rules before it.
                    ga = sb.ToString().Trim();
                }
            }
            catch (Exception er)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(),
                        b.y.aum(),
                        er.Message);
            }
        }

        /// <summary>
        /// Same as kl but for delete rules, with one difference: the rule text is appended before
        /// the empty check, so an empty rule still adds a separator. Its result goes to deleteRuleFilter.
        /// </summary>
        private void km(List<DeleteRules> deleteRules)
        {
            try
            {
                System.Text.StringBuilder sb = new StringBuilder();
                fz = true;
                foreach (DeleteRules rule in deleteRules)
                {
                    sb.Append(rule.InternalRule + b.y.aam());

                    if (!string.IsNullOrEmpty(rule.InternalRule))
                    {
                        // The same bracket scan as in kl. A rule without a close marker throws and
                        // ends the loop, so deleteRuleFilter keeps the text built up to the
                        // previous rule.
                        int openbrackert = rule.InternalRule.IndexOf(b.y.adk());
                        int closebracket = rule.InternalRule.IndexOf(b.y.afm());
                        int length = rule.InternalRule.Length;
                        string stringbtwnbrackets = rule.InternalRule.Substring(openbrackert + 1, closebracket - (openbrackert + 1)).Trim();
                        if (stringbtwnbrackets.EndsWith(b.y.atp(), StringComparison.InvariantCultureIgnoreCase)
                                && stringbtwnbrackets != b.y.asv()
                                && stringbtwnbrackets != b.y.ata()
                                && stringbtwnbrackets != b.y.asu()
                                && stringbtwnbrackets != b.y.asw())
                        {
                            fz = false;
                        }
                    }
                    fz = fz && (_taskSettings.Metadata.FolderContentTypeOption != MetadataContentTypeOptions.Data);
                    deleteRuleFilter = sb.ToString().Trim();
                }
            }
            catch (Exception er)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(),
                        b.y.auk(),
                        er.Message);
            }
        }

        /// <summary>
        /// Adds one column per destination field that passes q4CKF() and is not named Г, named by
        /// the field's internal name plus ask(). Type agc becomes DateTime, asl and asm become
        /// double, and any other type becomes string. kq and FillRuleRow use the same field filter
        /// and write exactly these columns. The Contains checks mean a repeated call adds nothing
        /// new. Nothing happens while RuleConditionTable is null.
        /// </summary>
        private void PrepareCustomMetadataRuleTableStructure()
        {
            try
            {
                if (RuleConditionTable != null)
                {
                    foreach (RemoteSiteModel.RemoteListField code in _destinationList.GetListFields())
                    {
                        if (code.q4CKF() && code.GetInternalName() != b.y.Г())
                        {
                            if (code.GetFieldTypeName() == b.y.agc())
                            {
                                #region  Date

                                if (!RuleConditionTable.Columns.Contains(code.GetInternalName() + b.y.ask()))
                                {
                                    RuleConditionTable.Columns.Add(new DataColumn
                                                   (code.GetInternalName() + b.y.ask(),
                                                    typeof(DateTime)));
                                }

                                #endregion  Date
                            }
                            else if (code.GetFieldTypeName() == b.y.asl())
                            {
                                #region Number

                                if (!RuleConditionTable.Columns.Contains(code.GetInternalName() + b.y.ask()))
                                {
                                    // Columns of type asl are stored as double, so kq and FillRuleRow
                                    // keep the fractional part of source values.
                                    RuleConditionTable.Columns.Add(new DataColumn
                                                   (code.GetInternalName() + b.y.ask(),
                                                    typeof(double)));
                                }

                                #endregion Number
                            }
                            else if (code.GetFieldTypeName() == b.y.asm())
                            {
                                #region Decimal

                                if (!RuleConditionTable.Columns.Contains(code.GetInternalName() + b.y.ask()))
                                {
                                    RuleConditionTable.Columns.Add(new DataColumn
                                                   (code.GetInternalName() + b.y.ask(),
                                                    typeof(double)));
                                }

                                #endregion Decimal
                            }
                            else
                            {
                                #region All

                                if (!RuleConditionTable.Columns.Contains(code.GetInternalName() + b.y.ask()))
                                {
                                    RuleConditionTable.Columns.Add(new DataColumn
                                                   (code.GetInternalName() + b.y.ask(),
                                                    typeof(String)));
                                }

                                #endregion All
                            }
                        }
                    }
                }
            }
            catch (Exception er)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(),
                        b.y.auj(),
                        er.Message);
            }
        }

        /// <summary>
        /// Checks every update rule against the mapped columns and builds the filter text for rules
        /// that have no InternalRule yet. Any mismatch sets umLokZ to false and adds a message to
        /// _prepareInternalRuleError. Unlike kl, this always overwrites ga with the rebuilt text.
        /// </summary>
        private void CheckMetadataRules()
        {
            // sr_temp, columnavail and checkvalues are declared outside the rule loop, so they
            // carry over from one rule to the next. checkvalues changes only in the aud branch
            // below, and columnavail is not set in the non-aud branch.
            MetadataSubRules sr_temp;
            bool columnavail = false;
            bool checkvalues = true;
            System.Text.StringBuilder sb = new StringBuilder();
            try
            {
                // umLokZ starts true and only the failure paths below clear it.
                // _prepareInternalRuleError is only appended to in this method, never reset.
                umLokZ = true;
                List<UpdateRules> metadataRules = _taskSettings.metadataRules;
                foreach (UpdateRules rule in metadataRules)
                {
                    if (rule.SubRules != null)
                    {
                        if (string.IsNullOrEmpty(rule.InternalRule))
                        {
                            // The scan stops at the first field whose display name matches. Each
                            // non-matching field sets columnavail to false, so with no match it
                            // ends false. With an empty field list it keeps the previous rule's
                            // value.
                            foreach (RemoteSiteModel.RemoteListField code in _destinationList.GetListFields())
                            {
                                // Rules are matched to columns by display name. The built text
                                // points at the suffixed internal name, which is the column PrepareCustomMetadataRuleTableStructure
                                // adds.
                                if (code.GetDisplayName() == rule.SubRules.DisplayName)
                                {
                                    columnavail = true;
                                    // kn gets the field's type name first and the rule's type
                                    // second. On a mismatch the rule is reported and the scan
                                    // stops with columnavail still true, so only the type message
                                    // is added for that rule.
                                    if (kn(code.GetFieldTypeName(), rule.SubRules.Type))
                                    {
                                        sr_temp = rule.SubRules;
                                        sr_temp.DisplayName = code.GetDisplayName() + b.y.atp();
                                        sr_temp.InternalName = code.GetInternalName() + b.y.ask();
                                        #region

                                        // Operators ajb and ajc take no value: the text is the
                                        // relation, adk, the column name, atq and then the
                                        // operator itself.
                                        if (sr_temp.Operator == b.y.ajb() || sr_temp.Operator == b.y.ajc())
                                        {
                                            rule.InternalRule += sr_temp.Relation + b.y.adk() + rule.SubRules.InternalName + b.y.atq() + sr_temp.Operator;
                                            break;
                                        }
                                        else if (sr_temp.Operator == b.y.atr())
                                        {
                                            // atr, att and aje differ only in where aij() is
                                            // placed around the value: after it, before it, or on
                                            // both sides, always inside the quotes.
                                            rule.InternalRule += sr_temp.Relation + b.y.adk() + sr_temp.InternalName + b.y.ats() + StringFormat.Quotes(sr_temp.Value + b.y.aij());
                                            break;
                                        }
                                        else if (sr_temp.Operator == b.y.att())
                                        {
                                            rule.InternalRule += sr_temp.Relation + b.y.adk() + sr_temp.InternalName + b.y.ats() + StringFormat.Quotes(b.y.aij() + sr_temp.Value);
                                            break;
                                        }
                                        else if (sr_temp.Operator == b.y.aje())
                                        {
                                            rule.InternalRule += sr_temp.Relation + b.y.adk() + sr_temp.InternalName + b.y.ats() + StringFormat.Quotes(b.y.aij() + sr_temp.Value + b.y.aij());
                                            break;
                                        }
                                        else if (sr_temp.Operator == b.y.ajd())
                                        {
                                            // ajd writes three comparisons on the same column,
                                            // joined by atx and closed by amh. The first has the
                                            // value between atv and atw, the second uses aty with
                                            // the plain quoted value, and the third has aij on
                                            // both sides.
                                            rule.InternalRule += sr_temp.Relation + b.y.atu() + sr_temp.InternalName + b.y.ats() +
                                                    StringFormat.Quotes(b.y.atv() + sr_temp.Value + b.y.atw()) +
                                                    b.y.atx() + sr_temp.InternalName +
                                                    b.y.aty() + StringFormat.Quotes(sr_temp.Value) +
                                                    b.y.atx() + sr_temp.InternalName +
                                                    b.y.ats() + StringFormat.Quotes(b.y.aij() + sr_temp.Value + b.y.aij()) +
                                                    b.y.amh();
                                            break;
                                        }
                                        // Any operator not handled above ends up here. On a date
                                        // column, a value that parses as a date is written in the
                                        // afs format with its own delimiters. Otherwise number types (asl and asm)
                                        // are written unquoted and every other type is quoted.
                                        DateTime result;
                                        // With AssumeUniversal and AdjustToUniversal, a value with
                                        // no zone is read as UTC and kept in UTC. Unlike kq, no
                                        // b3xyB() minutes are subtracted before the value is
                                        // formatted with afs().
                                        if (code.GetFieldTypeName() == b.y.agc() && DateTime.TryParse(sr_temp.Value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out result))
                                        {
                                            rule.InternalRule += sr_temp.Relation + b.y.adk() + sr_temp.InternalName + b.y.atq() +
                                                    sr_temp.Operator + b.y.atz() + result.ToString(b.y.afs()) + b.y.Ў();
                                            break;
                                        }
                                        else
                                        {
                                            // The number check uses the rule's own Type, not the
                                            // field's. When the rule type is asl or asm, kn has
                                            // already required the field type to be one of those
                                            // two.
                                            if (sr_temp.Type == b.y.asl() || sr_temp.Type == b.y.asm())
                                            {
                                                rule.InternalRule += sr_temp.Relation + b.y.adk() + sr_temp.InternalName + b.y.atq() + sr_temp.Operator + b.y.aam() + sr_temp.Value;
                                                break;
                                            }
                                            else
                                            {
                                                rule.InternalRule += sr_temp.Relation + b.y.adk() + sr_temp.InternalName + b.y.atq() + sr_temp.Operator + b.y.aam() + StringFormat.Quotes(sr_temp.Value);
                                                break;
                                            }
                                        }
                                        #endregion
                                    }
                                    else
                                    {
                                        umLokZ = false;
                                        _prepareInternalRuleError += b.y.aua() + rule.SubRules.DisplayName + b.y.aub();
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(),
                                                b.y.auc(),
                                                b.y.aua() + rule.SubRules.DisplayName + b.y.aub());
                                        break;
                                    }
                                }
                                else
                                {
                                    columnavail = false;
                                }
                            }
                        }
                        else
                        {
                            // A rule that already has an InternalRule is valid only with operator
                            // aud, and only when ImportedMetadataTable has a column named by the rule's value.
                            sr_temp = rule.SubRules;
                            if (sr_temp.Operator == b.y.aud())
                            {
                                columnavail = true;
                                checkvalues = false;
                                // If ImportedMetadataTable is null, checkvalues becomes false and the rule is
                                // reported as invalid at line 380.
                                checkvalues = ImportedMetadataTable != null && ImportedMetadataTable.Columns.Contains(sr_temp.Value);
                            }
                            else
                            {
                                // A non-aud operator is only logged here. umLokZ is cleared only
                                // if columnavail or checkvalues, carried over from an earlier
                                // rule, is false.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(),
                                 b.y.auc(),
                                 b.y.aue()
                                 );
                            }
                        }
                        // Runs after either branch. The message names the rule by its DisplayName.
                        if (!columnavail)
                        {
                            umLokZ = false;
                            _prepareInternalRuleError += b.y.auf() + rule.SubRules.DisplayName + b.y.aug();
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(),
                                    b.y.auc(),
                                    b.y.auf() + rule.SubRules.DisplayName + b.y.aug());
                        }
                        // Here the message names the rule by its Value. The stored text ends with
                        // auh() while the logged text ends with aui().
                        if (!checkvalues)
                        {
                            umLokZ = false;
                            _prepareInternalRuleError += b.y.auf() + rule.SubRules.Value + b.y.auh();
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(),
                                   b.y.auc(),
                                   b.y.auf() + rule.SubRules.Value + b.y.aui());
                        }
                    }
                    // Every rule's text is appended, including rules with no SubRules and rules
                    // left without text after a failed check, which add only the separator.
                    sb.Append(rule.InternalRule + b.y.aam());

                    ga = sb.ToString().Trim();
                }
            }
            catch (Exception er)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(),
                        b.y.auc(),
                        er.Message);
            }
        }

        /// <summary>
        /// Tells whether a field type and a rule type belong to the same group: {atl, atm, atn},
        /// {Є, Ѕ}, {agc}, {asl, asm} or {aee, aef}. For example, rule type asm with field type asl
        /// gives true, and rule type agc with field type asl gives false. A rule type in no group,
        /// null included, gives true for any field type.
        /// </summary>
        private bool kn(string code_internalname, string Sql_internalname)
        {
            bool datatypematch = false;
            try
            {
                if (Sql_internalname == b.y.atl() ||
                    Sql_internalname == b.y.atm() ||
                    Sql_internalname == b.y.atn())
                {
                    datatypematch = (code_internalname == b.y.atl() ||
                                     code_internalname == b.y.atm() ||
                                     code_internalname == b.y.atn());
                }
                else if (Sql_internalname == b.y.Є() ||
                         Sql_internalname == b.y.Ѕ())
                {
                    datatypematch = (code_internalname == b.y.Є() ||
                                     code_internalname == b.y.Ѕ());
                }
                else if (Sql_internalname == b.y.agc())
                {
                    datatypematch = (code_internalname == b.y.agc());
                }
                else if (Sql_internalname == b.y.asl() ||
                         Sql_internalname == b.y.asm())
                {
                    datatypematch = (code_internalname == b.y.asl() ||
                                     code_internalname == b.y.asm());
                }
                else if (Sql_internalname == b.y.aee() ||
                         Sql_internalname == b.y.aef())
                {
                    datatypematch = (code_internalname == b.y.aee() ||
                                     code_internalname == b.y.aef());
                }
                else
                {
                    datatypematch = true;
                }
            }
            catch (Exception er)
            {
                datatypematch = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(),
                        b.y.ato(),
                        er.Message);
            }
            return datatypematch;
        }

        #endregion

        #region

        /// <summary>
        /// Called before each item is processed. It discards the pending row, empties the table,
        /// and resets the working filter rowFilter to the template ga. This keeps date values
        /// substituted for the previous item out of the next one.
        /// </summary>
        private void pXiaR()
        {
            try
            {
                // qyHdm becomes true again only when ko substitutes a date for the new item.
                qyHdm = false;
                // Clearing the reference makes the next fill method call NewRow, so the new item
                // starts from an empty row instead of the previous item's values.
                if (_metadataRuleRow != null) { _metadataRuleRow.Delete(); _metadataRuleRow = null; }
                if (RuleConditionTable != null) { RuleConditionTable.Rows.Clear(); }
                rowFilter = ga;
            }
            catch (Exception er)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(),
                      b.y.atk(),
                      er.Message);
            }
        }

        /// <summary>
        /// Replaces the date placeholders recorded in dateRules with the current item's values. It
        /// works on a copy, so ga stays a reusable template.
        /// </summary>
        private void ko()
        {
            string tempInternalrule = string.Empty;
            try
            {
                tempInternalrule = ga;
                foreach (DateRule dTime in dateRules)
                {
                    // Each entry has its own try, so a failing entry is logged and skipped while
                    // replacements already made in tempInternalrule are kept.
                    try
                    {
                        if (dTime.od)
                        {
                            string findString = b.y.atf() + StringFormat.Quotes(dTime.oc);
                            if (tempInternalrule.Contains(findString))
                            {
                                DateTime dt_temp = DateTime.Now;
                                // On failure TryParse sets dt_temp to DateTime.MinValue, which is
                                // why DateTime.Now is assigned again. This parse uses the current
                                // culture. Replace swaps every occurrence of the marker, not only
                                // the first.
                                if (!DateTime.TryParse(it[dTime.oc].ToString(), out dt_temp))
                                    dt_temp = DateTime.Now;
                                tempInternalrule = tempInternalrule.Replace(findString, b.y.atg() + dt_temp.ToString(b.y.afs()) + b.y.Ў());
                                qyHdm = true;
                            }
                        }
                        else
                        {

                            string findString = b.y.ath() + StringFormat.Quotes(dTime.oc);
                            if (tempInternalrule.Contains(findString))
                            {
                                DateTime dt_temp = DateTime.Now;
                                if (!DateTime.TryParse(it[dTime.oc].ToString(), out dt_temp))
                                    dt_temp = DateTime.Now;
                                tempInternalrule = tempInternalrule.Replace(findString, b.y.ati() + dt_temp.ToString(b.y.afs()) + b.y.Ў());
                                qyHdm = true;
                            }
                        }
                    }
                    catch (Exception er)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(),
                            b.y.atj(),
                            er.Message);
                    }
                }
                // rowFilter is set only after the whole pass. pXiaR has already set it to ga, so
                // if no marker is found the result equals ga.
                rowFilter = tempInternalrule;
            }
            catch (Exception er)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(),
                            b.y.atj(),
                            er.Message);
            }
        }

        /// <summary>
        /// Copies the values by position into the pending row. The source row's layout must match
        /// the cloned ImportedMetadataTable columns, which come first in RuleConditionTable. Extra source values cause a throw,
        /// which is logged. Fewer values fill only the leading columns.
        /// </summary>
        private void CopySourceRow(DataRow sourceRow)
        {
            if (fy || ZISES)
            {
                try
                {
                    if (RuleConditionTable != null)
                    {
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = RuleConditionTable.NewRow();
                        }
                        // A null source leaves the row as it is, created but unchanged.
                        if (sourceRow != null)
                        {
                            // Each value is converted to its column's type. A value that cannot be
                            // converted throws and is logged.
                            _metadataRuleRow.ItemArray = sourceRow.ItemArray;
                        }
                    }
                }
                catch (Exception er)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(),
                           b.y.ate(),
                           er.Message);
                }
            }
        }

        /// <summary>
        /// Fills the built-in columns of the pending row for one item. It can run before or after
        /// CopySourceRow, kq or FillRuleRow, because each of them creates the row only if it is missing.
        /// </summary>
        private void kp(DateTime created, DateTime modified, double size, string modBy, string appBy,
            string Status, string FileRef, string FileName, string ListGroup, string libName, string SiteUrl, bool isAdd)
        {
            DateTime createddate = DateTime.MinValue;
            DateTime modifieddate = DateTime.MinValue;
            if (fy || ZISES)
            {
                try
                {
                    if (RuleConditionTable != null)
                    {
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = RuleConditionTable.NewRow();
                        }

                        // Both times are moved back by b3xyB() minutes. With b3xyB() at 60, a time
                        // of 10:30 becomes 09:30.
                        createddate = created.AddMinutes(-_destinationList.b3xyB());
                        modifieddate = modified.AddMinutes(-_destinationList.b3xyB());
                        // asq and asr get only the date part, as a string that the DateTime column
                        // converts back, so their time of day is midnight. ass and ast below keep
                        // the full afs() form.
                        _metadataRuleRow[b.y.asq()] = createddate.ToShortDateString();
                        _metadataRuleRow[b.y.asr()] = modifieddate.ToShortDateString();

                        // An empty or null modBy stores DateTime.MinValue in both ass and ast
                        // instead of the shifted times.
                        if (string.IsNullOrEmpty(modBy))
                        {
                            _metadataRuleRow[b.y.ass()] = DateTime.MinValue.ToString(b.y.afs());
                            _metadataRuleRow[b.y.ast()] = DateTime.MinValue.ToString(b.y.afs());
                        }
                        else
                        {
                            _metadataRuleRow[b.y.ass()] = createddate.ToString(b.y.afs());
                            _metadataRuleRow[b.y.ast()] = modifieddate.ToString(b.y.afs());
                        }

                        _metadataRuleRow[b.y.asu()] = le(size);
                        // Both user columns are cleared first because the row is reused until
                        // pXiaR. Only one of them then holds modBy: asw when isAdd is true, asv
                        // otherwise.
                        _metadataRuleRow[b.y.asv()] = string.Empty;
                        _metadataRuleRow[b.y.asw()] = string.Empty;
                        if (isAdd)
                            _metadataRuleRow[b.y.asw()] = modBy;
                        else
                            _metadataRuleRow[b.y.asv()] = modBy;
                        _metadataRuleRow[b.y.bcc()] = appBy;
                        _metadataRuleRow[b.y.asx()] = Status;
                        _metadataRuleRow[b.y.asy()] = FileName;
                        _metadataRuleRow[b.y.asz()] = ListGroup;
                        _metadataRuleRow[b.y.ata()] = FileRef;
                        _metadataRuleRow[b.y.atb()] = libName;
                        _metadataRuleRow[b.y.atc()] = SiteUrl;
                    }
                }
                catch (Exception er)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(),
                           b.y.atd(),
                           er.Message);
                }
            }
        }

        /// <summary>
        /// Fills the suffixed import columns from the source record, converting each value to its
        /// column type. FillRuleRow is the same logic for a live row, with an added null check.
        /// </summary>
        private void kq(RemoteSiteModel.LibraryFolder sqlColumn)
        {
            DateTime dtVal = DateTime.MinValue;

            #region Fill Row
            if (fy || ZISES)
            {
                try
                {
                    if (RuleConditionTable != null)
                    {
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = RuleConditionTable.NewRow();
                        }

                        #region
                        // Uses the same field filter as PrepareCustomMetadataRuleTableStructure,
                        // so each column written here exists. If that method has not run, the
                        // first write throws an ArgumentException, and the fill is logged and
                        // abandoned.
                        foreach (RemoteSiteModel.RemoteListField code in _destinationList.GetListFields())
                        {
                            if (code.q4CKF() && code.GetInternalName() != b.y.Г())
                            {
                                if (code.GetFieldTypeName() == b.y.agc())
                                {
                                    #region
                                    // As in kp, a date value is read as UTC and shifted back by
                                    // b3xyB() minutes. A value that does not parse stores
                                    // DateTime.MinValue.
                                    if (DateTime.TryParse(sqlColumn.GetListItemProperties()[code.GetInternalName()].ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out dtVal))
                                    {
                                        _metadataRuleRow[code.GetInternalName() + b.y.ask()] = dtVal.AddMinutes(-_destinationList.b3xyB()).ToShortDateString();
                                    }
                                    else
                                        _metadataRuleRow[code.GetInternalName() + b.y.ask()] = DateTime.MinValue;
                                    #endregion
                                }
                                else if (code.GetFieldTypeName() == b.y.asl())
                                {
                                    #region
                                    if (!string.IsNullOrEmpty(sqlColumn.GetListItemProperties()[code.GetInternalName()].ToString()))
                                    {
                                        // double.Parse uses the current culture. Text that is not
                                        // numeric throws, and the rest of the row is skipped.
                                        _metadataRuleRow[code.GetInternalName() + b.y.ask()] = double.Parse(sqlColumn.GetListItemProperties()[code.GetInternalName()].ToString());
                                    }
                                    else
                                        _metadataRuleRow[code.GetInternalName() + b.y.ask()] = 0;
                                    #endregion
                                }
                                else if (code.GetFieldTypeName() == b.y.asm())
                                {
                                    #region
                                    // Empty text stores zero. asl writes an int 0 and asm writes
                                    // 0.0, and the double column converts both to the same value.
                                    if (!string.IsNullOrEmpty(sqlColumn.GetListItemProperties()[code.GetInternalName()].ToString()))
                                    {
                                        _metadataRuleRow[code.GetInternalName() + b.y.ask()] = double.Parse(sqlColumn.GetListItemProperties()[code.GetInternalName()].ToString());
                                    }
                                    else
                                        _metadataRuleRow[code.GetInternalName() + b.y.ask()] = 0.0;
                                    #endregion
                                }
                                else if (code.GetFieldTypeName() == b.y.adm())
                                {
                                    #region
                                    // Fields of type adm, which are stored as string columns, get
                                    // one of two fixed strings: arw when the text equals aiv()
                                    // exactly, anu for any other non-empty text, and an empty
                                    // string when the text is empty.
                                    if (!string.IsNullOrEmpty(sqlColumn.GetListItemProperties()[code.GetInternalName()].ToString()))
                                    {
                                        if (sqlColumn.GetListItemProperties()[code.GetInternalName()].ToString() == b.y.aiv())
                                            _metadataRuleRow[code.GetInternalName() + b.y.ask()] = b.y.arw();
                                        else
                                            _metadataRuleRow[code.GetInternalName() + b.y.ask()] = b.y.anu();
                                    }
                                    else
                                        _metadataRuleRow[code.GetInternalName() + b.y.ask()] = "";
                                    #endregion Boolean
                                }
                                else
                                {
                                    #region
                                    _metadataRuleRow[code.GetInternalName() + b.y.ask()] = sqlColumn.GetListItemProperties()[code.GetInternalName()].ToString();
                                    #endregion All
                                }
                            }
                        }
                        #endregion
                    }
                }
                catch (Exception er)
                {
                    // An exception at any field stops the loop. Fields written before it keep
                    // their values in the pending row.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(),
                            b.y.asp(),
                            er.Message);
                }
            }
            #endregion Fill Row
        }

        private void FillRuleRow(RemoteSiteModel.ExportItem liveRow)
        {
            DateTime dtVal = DateTime.MinValue;

            #region Fill Row

            if (fy || ZISES)
            {
                try
                {
                    if (RuleConditionTable != null)
                    {
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = RuleConditionTable.NewRow();
                        }

                        // When the item has no properties, the URL is logged and the pending row
                        // is left as it was, holding whatever earlier fill calls wrote.
                        if (liveRow.GetListItemProperties() != null)
                        {
                            #region
                            foreach (RemoteSiteModel.RemoteListField code in _destinationList.GetListFields())
                            {
                                if (code.q4CKF() && code.GetInternalName() != b.y.Г())
                                {
                                    if (code.GetFieldTypeName() == b.y.agc())
                                    {
                                        #region
                                        if (DateTime.TryParse(liveRow.GetListItemProperties()[code.GetInternalName()].ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out dtVal))
                                        {
                                            _metadataRuleRow[code.GetInternalName() + b.y.ask()] = dtVal.AddMinutes(-_destinationList.b3xyB()).ToShortDateString();
                                        }
                                        else
                                            _metadataRuleRow[code.GetInternalName() + b.y.ask()] = DateTime.MinValue;
                                        #endregion
                                    }
                                    else if (code.GetFieldTypeName() == b.y.asl())
                                    {
                                        #region
                                        if (!string.IsNullOrEmpty(liveRow.GetListItemProperties()[code.GetInternalName()].ToString()))
                                        {
                                            // Same conversion rule as in kq: parsing in the
                                            // current culture.
                                            _metadataRuleRow[code.GetInternalName() + b.y.ask()] = double.Parse(liveRow.GetListItemProperties()[code.GetInternalName()].ToString());
                                        }
                                        else
                                            _metadataRuleRow[code.GetInternalName() + b.y.ask()] = 0;
                                        #endregion
                                    }
                                    else if (code.GetFieldTypeName() == b.y.asm())
                                    {
                                        #region
                                        if (!string.IsNullOrEmpty(liveRow.GetListItemProperties()[code.GetInternalName()].ToString()))
                                        {
                                            _metadataRuleRow[code.GetInternalName() + b.y.ask()] = double.Parse(liveRow.GetListItemProperties()[code.GetInternalName()].ToString());
                                        }
                                        else
                                            _metadataRuleRow[code.GetInternalName() + b.y.ask()] = 0.0;
                                        #endregion
                                    }
                                    else if (code.GetFieldTypeName() == b.y.adm())
                                    {
                                        #region
                                        if (!string.IsNullOrEmpty(liveRow.GetListItemProperties()[code.GetInternalName()].ToString()))
                                        {
                                            if (liveRow.GetListItemProperties()[code.GetInternalName()].ToString() == b.y.aiv())
                                                _metadataRuleRow[code.GetInternalName() + b.y.ask()] = b.y.arw();
                                            else
                                                _metadataRuleRow[code.GetInternalName() + b.y.ask()] = b.y.anu();
                                        }
                                        else
                                            _metadataRuleRow[code.GetInternalName() + b.y.ask()] = "";
                                        #endregion Boolean
                                    }
                                    else
                                    {
                                        #region
                                        _metadataRuleRow[code.GetInternalName() + b.y.ask()] = liveRow.GetListItemProperties()[code.GetInternalName()].ToString();
                                        #endregion All
                                    }
                                }
                            }
                            #endregion
                        }
                        else
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(),
                           b.y.asn(),
                           liveRow.GetFullUrl(),
                           b.y.aso());
                        }
                    }
                }
                catch (Exception er)
                {
                    // The logged message carries the item's URL as well as the exception text, so
                    // a failing item can be found.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(),
                            b.y.asn(),
                            liveRow.GetFullUrl() + b.y.aam() +
                            er.Message);
                }
            }
            #endregion Fill Row
        }

        #endregion

    }
}
