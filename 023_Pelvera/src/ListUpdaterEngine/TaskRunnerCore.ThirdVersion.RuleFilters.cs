/*
 * Builds a condition table and expression text for update and delete rules, then fills one
 * condition row per item from imported data, file properties and destination list fields.
 * InitializeImportConditionTable creates RuleConditionTable when either rule setting asks for
 * import conditions. It then calls BuildUpdateRuleFilter and BuildDeleteRuleFilter, which write
 * gg, deleteRuleFilter, gf and dateRules. AddCustomFieldColumns and ValidateMetadataRules add the
 * list-field columns and the rule text that refers to them. SetImportRowValues, SetFileProperties
 * and the SetFieldValues overloads share _metadataRuleRow and create it on first use.
 * ResetFilterRow drops that row and resets rowFilter to gg, and ApplyDateFilters rebuilds
 * rowFilter from gg with date tokens replaced.
 */
#region Namespaces

using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Data;
using Pelvera.DocKIT.AllList.Updating.Model;
using Pelvera.DocKIT.Controls;

#endregion

namespace ListUpdaterEngine
{
    public partial class TaskRunnerCore : d, __nd696e69bc17857f94b8e2375.C0mct
    {
        /// <summary>
        /// Copies each settings object's ApplyImportCondition into ge and ZISES, and builds
        /// RuleConditionTable only when at least one is true. With both false the method leaves the
        /// table, gg, deleteRuleFilter and gf as they were. Failures are logged rather than thrown,
        /// so the caller goes on with whatever state was reached before the exception.
        /// </summary>
        private void InitializeImportConditionTable()
        {
            try
            {
                this.ge = this._taskSettings.UpdateRuleSettings.ApplyImportCondition;
                this.ZISES = this._taskSettings.DeleteRuleSettings.ApplyImportCondition;

                if (this.ge || this.ZISES)
                {
                    // A fresh empty table comes first so the fixed columns below still have a
                    // table when ImportedMetadataTable is null.
                    this.RuleConditionTable = new DataTable();

                    if (this.ImportedMetadataTable != null)
                    {
                        // Clone copies the schema without rows and keeps the column order. The
                        // u.aaj() suffix is appended to every cloned name, and SetImportRowValues
                        // depends on these columns keeping their positions at the front.
                        this.RuleConditionTable = this.ImportedMetadataTable.Clone();
                        foreach (DataColumn column in this.RuleConditionTable.Columns)
                            column.ColumnName += u.aaj();
                    }

                    // Fourteen fixed columns follow: four DateTime, one double and nine string.
                    // SetFileProperties writes to every one of them by these same names, so a
                    // rename here must be matched there.
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.ya(), typeof(DateTime)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.yc(), typeof(DateTime)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.yb(), typeof(DateTime)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.ye(), typeof(DateTime)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.yf(), typeof(double)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.yg(), typeof(string)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.yh(), typeof(string)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.yi(), typeof(string)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.yj(), typeof(string)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.ym(), typeof(string)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.yk(), typeof(string)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.yl(), typeof(string)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.yn(), typeof(string)));
                    this.RuleConditionTable.Columns.Add(new DataColumn(u.yo(), typeof(string)));

                    try
                    {
                        // Either list may be null, and the checks below treat null the same as
                        // empty.
                        List<UpdateRules> updateRules = this._taskSettings.metadataRules;
                        List<DeleteRules> deleteRules = this._taskSettings.deleteRules;

                        // A null or empty rule list leaves the filter for that action unset.
                        // When both are present, the update result is kept and combined with
                        // the delete one.
                        bool gfUpdate = true;
                        if (updateRules != null && updateRules.Count > 0)
                        {
                            // gf is read straight after this call because BuildDeleteRuleFilter
                            // sets it back to true. For example, update rules that clear gf and
                            // delete rules that leave it true give gf = true && false = false.
                            // With no update rules, gfUpdate stays true and gf is the delete
                            // builder's result alone.
                            this.BuildUpdateRuleFilter(updateRules);
                            gfUpdate = this.gf;
                        }

                        if (deleteRules != null && deleteRules.Count > 0)
                        {
                            this.BuildDeleteRuleFilter(deleteRules);
                            this.gf = this.gf && gfUpdate;
                        }
                    }
                    catch (Exception ex)
                    {
                        // This inner catch logs rule-building errors under u.aak(), apart from
                        // table errors under u.aal(). A failure here still leaves the table with
                        // its columns in place.
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aak(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aal(), ex.Message);
            }
        }

        /// <summary>
        /// Joins the InternalRule of every rule into one string, each followed by u.vz(), and
        /// stores the trimmed text in gg. gf starts true and becomes false when a referenced name
        /// ends in u.zf() and is not one of four excluded names. It also becomes false when
        /// FolderContentTypeOption is DoNotShowContentType.
        /// </summary>
        private void BuildUpdateRuleFilter(List<UpdateRules> rules)
        {
            try
            {
                StringBuilder filter = new StringBuilder();
                this.gf = true;
                foreach (UpdateRules updateRules in rules)
                {
                    if (!string.IsNullOrEmpty(updateRules.InternalRule))
                    {
                        filter.Append(updateRules.InternalRule + u.vz());

                        // The name is the trimmed text between the first u.zh() and the first
                        // u.aaf(). For example, with u.zh() at index 3 and u.aaf() at index 12,
                        // Substring(4, 8) takes the characters at 4 to 11.
                        int i = updateRules.InternalRule.IndexOf(u.zh());
                        int j = updateRules.InternalRule.IndexOf(u.aaf());

                        string name = updateRules.InternalRule.Substring(i + 1, j - (i + 1)).Trim();
                        // The suffix test ignores case under the invariant culture. The four
                        // exclusions are plain ordinal comparisons, so they match only on exact
                        // case.
                        if (name.EndsWith(u.zf(), StringComparison.InvariantCultureIgnoreCase) && name != u.yg() && name != u.ym() && name != u.yf() && name != u.yh())
                        {
                            this.gf = false;
                        }
                    }
                    else if (updateRules.SubRules.Operator == u.zy())
                    {
                        // A rule with no InternalRule but with operator u.zy() gets one built from
                        // its SubRules. A rule with neither adds nothing to the text.
                        MetadataSubRules subRule = updateRules.SubRules;
                        // A name of u.ya() adds a DateRule built with true, and a name of u.yb()
                        // adds one built with false. Any other name adds no DateRule but still
                        // gets its InternalRule below.
                        if (subRule.InternalName == u.ya())
                        {
                            this.dateRules.Add(new DateRule(subRule.Value, true));
                        }
                        else if (subRule.InternalName == u.yb())
                        {
                            this.dateRules.Add(new DateRule(subRule.Value, false));
                        }
                        // The built text is written back onto the rule object, so it stays on the
                        // settings' rule after this call. ValidateMetadataRules then treats that
                        // rule as already filled in. Relation, u.zh(), InternalName and u.aah()
                        // come before the value quoted by FilterQuoter.
                        updateRules.InternalRule = subRule.Relation + u.zh() + subRule.InternalName + u.aah() + TextUtilities.FilterQuoter.Quotes(subRule.Value);
                        filter.Append(updateRules.InternalRule + u.vz());
                    }

                    // gf and gg are updated inside the loop, so an exception part way through
                    // leaves them set from the rules already processed.
                    this.gf = this.gf && _taskSettings.Metadata.FolderContentTypeOption != ContentTypeOptions.DoNotShowContentType;
                    this.gg = filter.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                // Errors are logged under u.aai(), and gg keeps the text it last received.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aai(), ex.Message);
            }
        }

        /// <summary>
        /// Follows the same name test as BuildUpdateRuleFilter, with some differences. Every
        /// InternalRule is appended, even an empty one, which adds just the u.vz() separator.
        /// Nothing is built from SubRules and no DateRule is added.
        /// </summary>
        private void BuildDeleteRuleFilter(List<DeleteRules> rules)
        {
            try
            {
                StringBuilder filter = new StringBuilder();
                // This resets the same gf that BuildUpdateRuleFilter sets.
                // InitializeImportConditionTable calls the delete builder second and combines
                // its result with the update one.
                this.gf = true;
                foreach (DeleteRules deleteRules in rules)
                {
                    filter.Append(deleteRules.InternalRule + u.vz());
                    if (!string.IsNullOrEmpty(deleteRules.InternalRule))
                    {
                        // The name comes from the first u.zh() and the first u.aaf(), as in the
                        // update builder.
                        int i = deleteRules.InternalRule.IndexOf(u.zh());
                        int j = deleteRules.InternalRule.IndexOf(u.aaf());

                        string name = deleteRules.InternalRule.Substring(i + 1, j - (i + 1)).Trim();
                        if (name.EndsWith(u.zf(), StringComparison.InvariantCultureIgnoreCase) && name != u.yg() && name != u.ym() && name != u.yf() && name != u.yh())
                        {
                            this.gf = false;
                        }
                    }
                    this.gf = this.gf && _taskSettings.Metadata.FolderContentTypeOption != ContentTypeOptions.DoNotShowContentType;
                    // The delete expression is kept in deleteRuleFilter, apart from the update expression in
                    // gg.
                    this.deleteRuleFilter = filter.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                // Errors are logged under u.aag(), and deleteRuleFilter keeps the text from the
                // rules already processed.
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.aag(), ex.Message);
            }
        }

        /// <summary>
        /// Adds one column per destination list field that passes q4CKF() and is not named u.xn(),
        /// named by the internal name plus u.xp(). SetFieldValues uses the same test and the same
        /// names. The Contains check means repeat calls add nothing new. A null RuleConditionTable,
        /// as left when ge and ZISES are both false, makes this a no-op.
        /// </summary>
        private void AddCustomFieldColumns()
        {
            try
            {
                if (this.RuleConditionTable != null)
                {
                    foreach (RemoteSiteModel.RemoteListField field in _destinationList.GetListFields())
                    {
                        if (field.q4CKF() && field.GetInternalName() != u.xn() && !this.RuleConditionTable.Columns.Contains(field.GetInternalName() + u.xp()))
                        {
                            // The column type follows the field type: DateTime, Number (double),
                            // Currency (double), and string for all other types.
                            if (field.GetFieldTypeName() == u.xo())
                                this.RuleConditionTable.Columns.Add(new DataColumn(field.GetInternalName() + u.xp(), typeof(DateTime)));
                            else if (field.GetFieldTypeName() == u.xq())
                                this.RuleConditionTable.Columns.Add(new DataColumn(field.GetInternalName() + u.xp(), typeof(double)));
                            else if (field.GetFieldTypeName() == u.xr())
                                this.RuleConditionTable.Columns.Add(new DataColumn(field.GetInternalName() + u.xp(), typeof(double)));
                            else
                                this.RuleConditionTable.Columns.Add(new DataColumn(field.GetInternalName() + u.xp(), typeof(string)));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure part way through keeps the columns already added and logs under
                // u.aae().
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.aae(), ex.Message);
            }
        }

        /// <summary>
        /// Turns each rule's SubRules into InternalRule text and sets umLokZ, which starts true, to
        /// false when a rule can't be used. Each problem is appended to fy and logged. The method
        /// writes gg as BuildUpdateRuleFilter does, so whichever of the two runs later decides gg's
        /// text.
        /// </summary>
        private void ValidateMetadataRules()
        {
            bool isFound = false;
            bool flag = true;
            StringBuilder filter = new StringBuilder();
            try
            {
                this.umLokZ = true;
                List<UpdateRules> updateRules = this._taskSettings.metadataRules;
                // A null metadataRules throws here inside the try and ends in the logged catch,
                // with umLokZ left true and gg unchanged.
                foreach (UpdateRules rule in updateRules)
                {
                    if (rule.SubRules != null)
                    {
                        if (string.IsNullOrEmpty(rule.InternalRule))
                        {
                            // A destination field is matched to the rule by display name. Each
                            // non-matching field clears isFound and a match breaks out, so after a
                            // full pass isFound is true only when some field matched.
                            foreach (RemoteSiteModel.RemoteListField field in _destinationList.GetListFields())
                            {
                                if (field.GetDisplayName() == rule.SubRules.DisplayName)
                                {
                                    isFound = true;
                                    // IsTypeCompatible compares the field's type with the type
                                    // stored on the rule. The rule text is built only when the two
                                    // types are compatible.
                                    if (this.IsTypeCompatible(field.GetFieldTypeName(), rule.SubRules.Type))
                                    {
                                        MetadataSubRules subRules = rule.SubRules;
                                        // DisplayName and InternalName are overwritten on the
                                        // rule's own SubRules object. InternalName plus u.xp() is
                                        // the column name that AddCustomFieldColumns and
                                        // SetFieldValues use.
                                        subRules.DisplayName = field.GetDisplayName() + u.zf();
                                        subRules.InternalName = field.GetInternalName() + u.xp();
                                        // Operators u.zg() and u.axs() take no value, so the text
                                        // ends with the operator itself.
                                        if (subRules.Operator == u.zg() || subRules.Operator == u.axs())
                                        {
                                            rule.InternalRule = rule.InternalRule + subRules.Relation + u.zh() + rule.SubRules.InternalName + u.zi() + rule.SubRules.Operator;
                                        }
                                        else if (subRules.Operator == u.zj())
                                        {
                                            // Operators u.zj(), u.zl() and u.zm() share the u.zk()
                                            // form. They differ only in where u.to() is placed:
                                            // after the value, before it, or on both sides. The
                                            // whole value is then quoted.
                                            rule.InternalRule = rule.InternalRule + subRules.Relation + u.zh() + subRules.InternalName + u.zk() + TextUtilities.FilterQuoter.Quotes(subRules.Value + u.to());
                                        }
                                        else if (subRules.Operator == u.zl())
                                        {
                                            rule.InternalRule = rule.InternalRule + subRules.Relation + u.zh() + subRules.InternalName + u.zk() + TextUtilities.FilterQuoter.Quotes(u.to() + subRules.Value);
                                        }
                                        else if (subRules.Operator == u.zm())
                                        {
                                            rule.InternalRule = rule.InternalRule + subRules.Relation + u.zh() + subRules.InternalName + u.zk() + TextUtilities.FilterQuoter.Quotes(u.to() + subRules.Value + u.to());
                                        }
                                        else if (subRules.Operator == u.zn())
                                        {
                                            // Operator u.zn() builds three alternatives joined by
                                            // u.zr(), opened by u.zo() and closed by u.zt(). The
                                            // alternatives are the value between u.zp() and u.zq()
                                            // with u.zk(), the exact value with u.zs(), and the
                                            // value between two u.to() with u.zk().
                                            rule.InternalRule = rule.InternalRule + subRules.Relation + u.zo() + subRules.InternalName + u.zk() + TextUtilities.FilterQuoter.Quotes(u.zp() + subRules.Value + u.zq()) + u.zr() + subRules.InternalName + u.zs() + TextUtilities.FilterQuoter.Quotes(subRules.Value) + u.zr() + subRules.InternalName + u.zk() + TextUtilities.FilterQuoter.Quotes(u.to() + subRules.Value + u.to()) + u.zt();
                                        }
                                        else if (field.GetFieldTypeName() == u.xo() && DateTime.TryParse(subRules.Value, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out DateTime dateTime) == true)
                                        {
                                            // This branch applies only when the destination field
                                            // has the u.xo() type and Value parses under the
                                            // invariant culture as UTC. A date field whose value
                                            // fails to parse falls through to the number or
                                            // quoted-string branches below.
                                            rule.InternalRule = rule.InternalRule + subRules.Relation + u.zh() + subRules.InternalName + u.zi() + subRules.Operator + u.zu() + dateTime.ToString(u.yd()) + u.xh();
                                        }
                                        else if (subRules.Type == u.xq() || subRules.Type == u.xr())
                                        {
                                            // This branch is chosen by the rule's own Type, not
                                            // the field type. The value is appended raw, without
                                            // quotes, after the operator and u.vz().
                                            rule.InternalRule = rule.InternalRule + subRules.Relation + u.zh() + subRules.InternalName + u.zi() + subRules.Operator + u.vz() + subRules.Value;
                                        }
                                        else
                                        {
                                            // Every other case quotes the value with FilterQuoter.
                                            rule.InternalRule = rule.InternalRule + subRules.Relation + u.zh() + subRules.InternalName + u.zi() + subRules.Operator + u.vz() + TextUtilities.FilterQuoter.Quotes(subRules.Value);
                                        }
                                    }
                                    else
                                    {
                                        // On a type mismatch InternalRule stays empty, umLokZ goes
                                        // false, and fy and the log both get the display name
                                        // between u.zv() and u.zw().
                                        this.umLokZ = false;
                                        this.fy = this.fy + u.zv() + rule.SubRules.DisplayName + u.zw();
                                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.zx(), u.zv() + rule.SubRules.DisplayName + u.zw());
                                    }
                                    // The search stops at the first display-name match, whether or
                                    // not its type was compatible.
                                    break;
                                }
                                isFound = false;
                            }
                        }
                        else
                        {
                            // A rule whose InternalRule is already filled, as
                            // BuildUpdateRuleFilter does for u.zy() rules, lands here. Only
                            // operator u.zy() is accepted, and flag becomes true only when
                            // ImportedMetadataTable exists and has a column named by Value.
                            MetadataSubRules subRule = rule.SubRules;
                            if (subRule.Operator == u.zy())
                            {
                                isFound = true;
                                flag = false;
                                flag = this.ImportedMetadataTable != null && this.ImportedMetadataTable.Columns.Contains(subRule.Value);
                            }
                            else
                            {
                                // Other operators are logged with u.zz(), but this branch leaves
                                // umLokZ and fy unchanged.
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.zx(), u.zz());
                            }
                        }
                        // No matching display name clears umLokZ and records the display name
                        // between u.aaa() and u.aab().
                        if (!isFound)
                        {
                            this.umLokZ = false;
                            this.fy = this.fy + u.aaa() + rule.SubRules.DisplayName + u.aab();
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.zx(), u.aaa() + rule.SubRules.DisplayName + u.aab());
                        }
                        // A missing import column records Value, with u.aac() in fy but u.aad() in
                        // the log message.
                        if(!flag)
                        {
                            this.umLokZ = false;
                            this.fy = this.fy + u.aaa() + rule.SubRules.Value + u.aac();
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.zx(), u.aaa() + rule.SubRules.Value + u.aad());
                        }
                    }
                    // Every rule's InternalRule is appended, including empty ones and those that
                    // failed a check. gg is reassigned on each pass, so an exception keeps the
                    // text of the rules before it.
                    filter.Append(rule.InternalRule + u.vz());
                    this.gg = filter.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.zx(), ex.Message);
            }
        }

        /// <summary>
        /// Checks whether sharePointType belongs to the same group as dbType. The ten known type
        /// strings fall into five groups: codes 0–2, 3–4, 5 alone, 6–7 and 8–9. For example, dbType
        /// u.xq() maps to 6, so sharePointType must be u.xq() or u.xr(). A null or unknown dbType
        /// counts as compatible, and an exception counts as incompatible.
        /// </summary>
        private bool IsTypeCompatible(string sharePointType, string dbType)
        {
            bool result = false;
            try
            {
                if (dbType != null)
                {
                    // The lookup dictionary is built once into s.tSE4pZ and reused for as long as
                    // it stays non-null.
                    if (s.tSE4pZ == null)
                    {
                        s.tSE4pZ = new Dictionary<string, int>(10)
                        {
                            {
                                u.yx(),
                                0
                            },
                            {
                                u.yy(),
                                1
                            },
                            {
                                u.yz(),
                                2
                            },
                            {
                                u.za(),
                                3
                            },
                            {
                                u.zb(),
                                4
                            },
                            {
                                u.xo(),
                                5
                            },
                            {
                                u.xq(),
                                6
                            },
                            {
                                u.xr(),
                                7
                            },
                            {
                                u.zc(),
                                8
                            },
                            {
                                u.zd(),
                                9
                            }
                        };
                    }
                    int num;
                    if (s.tSE4pZ.TryGetValue(dbType, out num))
                    {
                        // A group match is decided by plain string equality on sharePointType, so
                        // a null or unlisted sharePointType gives false.
                        switch (num)
                        {
                            case 0:
                            case 1:
                            case 2:
                                {
                                    string sharePointName = sharePointType;
                                    result = (sharePointName == u.yx() || sharePointName == u.yy() || sharePointName == u.yz());
                                    break;
                                }
                            case 3:
                            case 4:
                                {
                                    string sharePointName = sharePointType;
                                    result = (sharePointName == u.za() || sharePointName == u.zb());
                                    break;
                                }
                            case 5:
                                {
                                    string sharePointName = sharePointType;
                                    result = (sharePointName == u.xo());
                                    break;
                                }
                            case 6:
                            case 7:
                                {
                                    string sharePointName = sharePointType;
                                    result = (sharePointName == u.xq() || sharePointName == u.xr());
                                    break;
                                }
                            case 8:
                            case 9:
                                {
                                    string sharePointName = sharePointType;
                                    result = (sharePointName == u.zc() || sharePointName == u.zd());
                                    break;
                                }
                        }
                    }
                    else
                    {
                        // A dbType missing from the dictionary is accepted, whatever the value of
                        // sharePointType.
                        result = true;
                    }
                }
                else
                {
                    result = true;
                }
            }
            catch (Exception ex)
            {
                // An exception makes the result false and logs the message under u.ze().
                result = false;
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.ze(), ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Clears qyHdm, deletes and forgets _metadataRuleRow, and empties RuleConditionTable.
        /// After this, the next setter call creates a fresh row through NewRow. Failures are logged
        /// under u.yw().
        /// </summary>
        private void ResetFilterRow()
        {
            try
            {
                this.qyHdm = false;
                if (this._metadataRuleRow != null)
                {
                    this._metadataRuleRow.Delete();
                    this._metadataRuleRow = null;
                }
                if (this.RuleConditionTable != null)
                {
                    this.RuleConditionTable.Rows.Clear();
                }
                // Date placeholders are replaced in rowFilter. Resetting it to gg keeps the values of
                // one item out of the next.
                this.rowFilter = this.gg;
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.yw(), ex.Message);
            }
        }

        /// <summary>
        /// Builds rowFilter from gg, not from the current rowFilter, so repeated calls do not stack
        /// replacements. A DateRule whose nq is true looks for the u.yr() token, and any other
        /// looks for u.yt(). The value looked up in fe by np is parsed, and every occurrence of the
        /// token is replaced. qyHdm is set when at least one replacement happens.
        /// </summary>
        private void ApplyDateFilters()
        {
            string expression = string.Empty;
            try
            {
                expression = this.gg;

                foreach (DateRule dateRule in this.dateRules)
                {
                    // Each DateRule has its own try, so a failing lookup or parse for one rule is
                    // logged and the other rules are still applied.
                    try
                    {
                        if (dateRule.nq)
                        {
                            string createdToken = u.yr() + TextUtilities.FilterQuoter.Quotes(dateRule.np);
                            if (expression.Contains(createdToken))
                            {
                                DateTime CreatedDate = DateTime.Now;
                                // On failure TryParse sets its out value to DateTime.MinValue, so
                                // the value is set back to DateTime.Now. Parsing here uses the
                                // current culture, while the output uses the u.yd() format between
                                // u.ys() and u.xh().
                                if (!DateTime.TryParse(this.fe[dateRule.np].ToString(), out CreatedDate))
                                {
                                    CreatedDate = DateTime.Now;
                                }
                                expression = expression.Replace(createdToken, u.ys() + CreatedDate.ToString(u.yd()) + u.xh());
                                this.qyHdm = true;
                            }
                        }
                        else
                        {
                            string modifiedToken = u.yt() + TextUtilities.FilterQuoter.Quotes(dateRule.np);
                            if (expression.Contains(modifiedToken))
                            {
                                DateTime ModifiedDate = DateTime.Now;
                                // Same fallback as above: if parsing fails the modified value
                                // becomes DateTime.Now. It is written between u.yu() and u.xh().
                                if (!DateTime.TryParse(this.fe[dateRule.np].ToString(), out ModifiedDate))
                                {
                                    ModifiedDate = DateTime.Now;
                                }
                                expression = expression.Replace(modifiedToken, u.yu() + ModifiedDate.ToString(u.yd()) + u.xh());
                                this.qyHdm = true;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.yv(), ex.Message);
                    }
                }
                // rowFilter is assigned only after the loop, so an exception outside the per-rule
                // try leaves the previous rowFilter unchanged.
                this.rowFilter = expression;
            }
            catch (Exception ex)
            {
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ut(), u.yv(), ex.Message);
            }
        }

        /// <summary>
        /// Does nothing unless ge or ZISES is true and RuleConditionTable exists. A null dr still
        /// creates the row but leaves it empty.
        /// </summary>
        private void SetImportRowValues(DataRow dr)
        {
            if (this.ge || this.ZISES)
            {
                try
                {
                    if (this.RuleConditionTable != null)
                    {
                        if (this._metadataRuleRow == null)
                            this._metadataRuleRow = this.RuleConditionTable.NewRow();

                        if (dr != null)
                        {
                            object[] itemArray = dr.ItemArray;
                            // ItemArray is assigned by position. This lines up only because RuleConditionTable
                            // was cloned from ImportedMetadataTable, so the imported columns come first and in the
                            // same order. The file-property and custom columns after them are left
                            // as they were.
                            this._metadataRuleRow.ItemArray = itemArray;
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.yq(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Writes the file data into the fourteen fixed columns that InitializeImportConditionTable
        /// adds. It runs only when ge or ZISES is true and the table exists, and it creates the
        /// shared row if needed.
        /// </summary>
        private void SetFileProperties(DateTime createddate, DateTime modifieddate, double fileSize, string createdBy, string modifiedBy, string internalurl, string externalUrl, string documentrelativerurl, string fileName, string title, string documentversion, bool flag)
        {
            DateTime new_createddate = DateTime.MinValue;
            DateTime new_modifiedddate = DateTime.MinValue;

            if (this.ge || this.ZISES)
            {
                try
                {
                    if (this.RuleConditionTable != null)
                    {
                        if (this._metadataRuleRow == null)
                        {
                            this._metadataRuleRow = this.RuleConditionTable.NewRow();
                        }

                        // Both dates are moved back by the offset in minutes from _destinationList.b3xyB(). For
                        // example, an offset of 60 turns 10:30 into 9:30.
                        new_createddate = createddate.AddMinutes(-_destinationList.b3xyB());
                        new_modifiedddate =  modifieddate.AddMinutes(-_destinationList.b3xyB());

                        // The u.ya() and u.yb() columns get date-only text in the current culture,
                        // which the DataRow converts into their DateTime type. The u.yc() and
                        // u.ye() columns get the full u.yd() format.
                        _metadataRuleRow[u.ya()] = new_createddate.ToShortDateString();
                        _metadataRuleRow[u.yb()] = new_modifiedddate.ToShortDateString();

                        // An empty createdBy sets both full-format columns to DateTime.MinValue,
                        // including the modified one, whatever modifiedBy holds.
                        if (string.IsNullOrEmpty(createdBy))
                        {
                            _metadataRuleRow[u.yc()] = DateTime.MinValue.ToString(u.yd());
                            _metadataRuleRow[u.ye()] = DateTime.MinValue.ToString(u.yd());
                        }
                        else
                        {
                            _metadataRuleRow[u.yc()] = new_createddate.ToString(u.yd());
                            _metadataRuleRow[u.ye()] = new_modifiedddate.ToString(u.yd());
                        }

                        _metadataRuleRow[u.yf()] = kn(fileSize);
                        // Both columns are cleared first so only one of them holds createdBy. For
                        // example, flag true gives u.yh() = createdBy and u.yg() = empty, and flag
                        // false gives the reverse.
                        _metadataRuleRow[u.yg()] = string.Empty;
                        _metadataRuleRow[u.yh()] = string.Empty;

                        if (flag)
                            _metadataRuleRow[u.yh()] = createdBy;
                        else
                            _metadataRuleRow[u.yg()] = createdBy;

                        _metadataRuleRow[u.yj()] = internalurl;
                        _metadataRuleRow[u.ym()] = externalUrl;
                        _metadataRuleRow[u.yl()] = fileName;
                        _metadataRuleRow[u.yn()] = title;
                        _metadataRuleRow[u.yi()] = modifiedBy;
                        _metadataRuleRow[u.yo()] = documentversion;
                        _metadataRuleRow[u.yk()] = documentrelativerurl;
                    }
                }
                catch (Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.yp(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Fills one column per destination list field, using the filter and names from
        /// AddCustomFieldColumns. That method must have run first, or the first write to a missing
        /// column throws and the catch skips the remaining fields. Dates are parsed under the
        /// invariant culture as UTC, moved back by b3xyB() minutes and stored as a short date. For
        /// example, a value at 01:00 with an offset of 120 becomes 23:00 of the previous day, so
        /// the stored date moves back one day.
        /// </summary>
        private void SetFieldValues(RemoteSiteModel.DocumentRecord item)
        {
            DateTime dateTime = DateTime.MinValue;

            if (this.ge || this.ZISES)
            {
                try
                {
                    if (this.RuleConditionTable != null)
                    {
                        if (this._metadataRuleRow == null)
                        {
                            this._metadataRuleRow = this.RuleConditionTable.NewRow();
                        }

                        foreach (RemoteSiteModel.RemoteListField field in _destinationList.GetListFields())
                        {
                            if (field.q4CKF() && field.GetInternalName() != u.xn())
                            {
                                if (field.GetFieldTypeName() == u.xo())
                                {
                                    if (DateTime.TryParse(item.GetListItemProperties()[field.GetInternalName()].ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dateTime))
                                    {
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = dateTime.AddMinutes(-_destinationList.b3xyB()).ToShortDateString();
                                    }
                                    else
                                    {
                                        // An unparsable date stores DateTime.MinValue itself
                                        // rather than a short-date string.
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = DateTime.MinValue;
                                    }
                                }
                                else if (field.GetFieldTypeName() == u.xq())
                                {
                                    // The value is parsed as double, so a fractional part is
                                    // kept. An empty value stores 0.
                                    if (!string.IsNullOrEmpty(item.GetListItemProperties()[field.GetInternalName()].ToString()))
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = double.Parse(item.GetListItemProperties()[field.GetInternalName()].ToString());
                                    else
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = 0;
                                }
                                else if (field.GetFieldTypeName() == u.xr())
                                {
                                    // u.xr() values are parsed the same way; this branch stores
                                    // 0.0 when the value is empty.
                                    if (!string.IsNullOrEmpty(item.GetListItemProperties()[field.GetInternalName()].ToString()))
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = double.Parse(item.GetListItemProperties()[field.GetInternalName()].ToString());
                                    else
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = 0.0;
                                }
                                else if (field.GetFieldTypeName() == u.xt())
                                {
                                    // A u.xt() field stores u.xu() when its text equals u.vr(),
                                    // u.xv() for any other non-empty text, and an empty string
                                    // when it is empty.
                                    if (!string.IsNullOrEmpty(item.GetListItemProperties()[field.GetInternalName()].ToString()))
                                    {
                                        if (item.GetListItemProperties()[field.GetInternalName()].ToString() == u.vr())
                                            this._metadataRuleRow[field.GetInternalName() + u.xp()] = u.xu();
                                        else
                                            this._metadataRuleRow[field.GetInternalName() + u.xp()] = u.xv();
                                    }
                                    else
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = "";
                                }
                                else
                                    this._metadataRuleRow[field.GetInternalName() + u.xp()] = item.GetListItemProperties()[field.GetInternalName()].ToString();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // The first failing field ends the loop and logs under u.xz(), while fields
                    // already written keep their values.
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.xz(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Applies the same per-field rules as the DocumentRecord overload to a folder's list-item
        /// properties. Errors are logged under u.xy() instead of u.xz().
        /// </summary>
        private void SetFieldValues(RemoteSiteModel.LibraryFolder item)
        {
            DateTime dateTime = DateTime.MinValue;

            if (this.ge || this.ZISES)
            {
                try
                {
                    if (this.RuleConditionTable != null)
                    {
                        if (this._metadataRuleRow == null)
                        {
                            this._metadataRuleRow = this.RuleConditionTable.NewRow();
                        }

                        foreach (RemoteSiteModel.RemoteListField field in _destinationList.GetListFields())
                        {
                            if (field.q4CKF() && field.GetInternalName() != u.xn())
                            {
                                if (field.GetFieldTypeName() == u.xo())
                                {
                                    // The date is parsed and offset as above and stored as a short
                                    // date; DateTime.MinValue is stored when it can't be parsed.
                                    if (DateTime.TryParse(item.GetListItemProperties()[field.GetInternalName()].ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out dateTime))
                                    {
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = dateTime.AddMinutes(-_destinationList.b3xyB()).ToShortDateString();
                                    }
                                    else
                                    {
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = DateTime.MinValue;
                                    }
                                }
                                else if (field.GetFieldTypeName() == u.xq())
                                {
                                    // Same rule: the value is parsed as double.
                                    if (!string.IsNullOrEmpty(item.GetListItemProperties()[field.GetInternalName()].ToString()))
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = double.Parse(item.GetListItemProperties()[field.GetInternalName()].ToString());
                                    else
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = 0;
                                }
                                else if (field.GetFieldTypeName() == u.xr())
                                {
                                    if (!string.IsNullOrEmpty(item.GetListItemProperties()[field.GetInternalName()].ToString()))
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = double.Parse(item.GetListItemProperties()[field.GetInternalName()].ToString());
                                    else
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = 0.0;
                                }
                                else if (field.GetFieldTypeName() == u.xt())
                                {
                                    // Same mapping as above: text equal to u.vr() stores u.xu(),
                                    // other non-empty text stores u.xv(), and empty text stores an
                                    // empty string.
                                    if (!string.IsNullOrEmpty(item.GetListItemProperties()[field.GetInternalName()].ToString()))
                                    {
                                        if (item.GetListItemProperties()[field.GetInternalName()].ToString() == u.vr())
                                            this._metadataRuleRow[field.GetInternalName() + u.xp()] = u.xu();
                                        else
                                            this._metadataRuleRow[field.GetInternalName() + u.xp()] = u.xv();
                                    }
                                    else
                                        this._metadataRuleRow[field.GetInternalName() + u.xp()] = "";
                                }
                                else
                                    this._metadataRuleRow[field.GetInternalName() + u.xp()] = item.GetListItemProperties()[field.GetInternalName()].ToString();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(u.ui(), u.xy(), ex.Message);
                }
            }
        }
    }
}
