/*
 * Turns user-defined column rules into one item filter expression in _itemConditionQuery and
 * records why rules cannot be used in _doesRuleAllowToValidate and _prepareInternalRuleError. For
 * each prepared rule, PrepareItemInternalRuleForUserDefinedColumn finds the matching column on
 * _sourceList and checks type compatibility through ValidateDataType. It then builds an
 * operator-specific clause, with GetBooleanValue normalising boolean values, and appends it to the
 * rule's InternalRule. Both outputs are shared instance state, so the rule method must run before
 * anything reads them. PrepareMetadataRule separately resets the metadata rule row and table.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Text.RegularExpressions;
using System.Linq;

using Pelvera.XPlica.Exporting.Model;
using static Pelvera.XPlica.Exporting.Constants;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting;

using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using System.Globalization;
using System.Security.Authentication;
using Pelvera.SharePoint.Remoting;
using Field = Pelvera.SharePoint.Remoting.SPField;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// To Prepare Item Internal Rule For User Defined Custom Column
        /// </summary>
        private void PrepareItemInternalRuleForUserDefinedColumn(List<MigrationRules> rules)
        {
            // Cleared first so the query holds only this call's rules, even if an exception stops
            // the loop early.
            _itemConditionQuery = "";
            int selectCount = 0;
            string selectedItems = string.Empty;
            string tempRule = string.Empty;
            MetadataSubRules ruleRow;
            // Set per column in the loop below, so after the loop it reflects the last column
            // examined unless the loop broke on a title match.
            bool doesRuleExists = false;

            StringBuilder sb = new StringBuilder();
            char[] chars = { '(', ')' };
            string logicalSubRule = LogicalRuleOperatorConstants.ANDSYMBOL;
            string logicalRule = LogicalRuleOperatorConstants.ORSYMBOL;
            string caption = string.Empty;

            try
            {
                // Starts as true; a type mismatch or a missing column sets it to false for the
                // whole rule set.
                _doesRuleAllowToValidate = true;

                // The standard folder and item enumeration query is added at most once, because
                // the setting is switched off straight after.
                if (_taskSettings.appendCustomCamlQuery)
                {
                    AddStandardQueryForFolderAndItemEnumerationProcess();
                    _taskSettings.appendCustomCamlQuery = false;
                }

                // Rows without SubRules skip column matching, but their InternalRule is still
                // appended to the query at the bottom of the loop.
                foreach (MigrationRules row in PrepareMigrationRules(rules))
                {
                    if (row.SubRules != null)
                    {
                        // ID and Title rules are matched by the display title of the list's Title
                        // field. If the list has no Title field, caption keeps the value from an
                        // earlier rule in this call, or stays empty.
                        if (string.Equals(row.SubRules.InternalName, SharePointConstants.ID_FIELD, StringComparison.InvariantCultureIgnoreCase)
                            || string.Equals(row.SubRules.InternalName, SharePointConstants.TITLE_FIELD, StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (_sourceList.Fields.GetFieldByInternalName(SharePointConstants.TITLE_FIELD) != null)
                            {
                                caption = _sourceList.Fields.GetFieldByInternalName(SharePointConstants.TITLE_FIELD).Title;
                            }

                            row.SubRules.DisplayName = caption;
                        }

                        // Columns are matched by title, ignoring case; a matching title is also
                        // checked against the rule's internal name when one is given.
                        foreach (Field column in (CollectionBase)_sourceList.Fields)
                        {
                            if (string.Equals(column.Title, row.SubRules.DisplayName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                doesRuleExists = true;

                                // The title matched but this column has a different internal name,
                                // so the search goes on; a later column with a different title
                                // resets doesRuleExists to false.
                                if (!string.IsNullOrEmpty(row.SubRules.InternalName) && !string.Equals(column.InternalName, row.SubRules.InternalName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    continue;
                                }

                                // On a compatible type, this branch builds one clause and breaks;
                                // an incompatible type falls to the else branch, which records an
                                // error and also breaks.
                                if (ValidateDataType(column.TypeAsString, row.SubRules.Type))
                                {
                                    // ruleRow is the same object as row.SubRules, so the name
                                    // suffixes added below also change the rule itself.
                                    ruleRow = row.SubRules;
                                    ruleRow.DisplayName = column.Title + StringExtension.REFERENCE_IDENTIFIER;
                                    ruleRow.InternalName = column.InternalName + InternalFieldIdentifierConstants.MULTILINE_TEXT;
                                    string relation = ruleRow.Relation;
                                    // The untrimmed rule is kept because the comparisons with the
                                    // AND and OR symbols below must see it before its leading
                                    // parentheses are removed.
                                    string internalRule = row.InternalRule;
                                    row.InternalRule = row.InternalRule.TrimStart(chars);

                                    // When the stored rule is just the AND symbol, AND is carried
                                    // into the clause prefix instead.
                                    if (string.Equals(internalRule, logicalSubRule))
                                    {
                                        relation += logicalSubRule;
                                    }

                                    // Group and role clauses use row.SubRules.InternalName, which
                                    // already carries the suffix added above, and put the operator
                                    // where other branches put a value.
                                    if (ruleRow.Operator == DataTypeOperatorConstants.GROUPOPERATOR || ruleRow.Operator == DataTypeOperatorConstants.ROLEOPERATOR)
                                    {
                                        // For Group and Role Operator.
                                        tempRule = relation + ParenthesesConstants.OPENPARENTHESES
                                            + row.SubRules.InternalName + DataTypeOperatorConstants.EQUALTO + row.SubRules.Operator;
                                    }
                                    else if (ruleRow.Operator == DataTypeOperatorConstants.ENDSWITH)
                                    {
                                        // For Ends With
                                        tempRule = relation + ParenthesesConstants.OPENPARENTHESES
                                            + ruleRow.InternalName + DataTypeOperatorConstants.CONTAINS + StringFormat.Quotes(DataTypeOperatorConstants.ESCAPEVALUE + ruleRow.Value);
                                    }
                                    else if (ruleRow.Operator == DataTypeOperatorConstants.STARTSWITH)
                                    {
                                        // For Starts With.
                                        tempRule = relation + ParenthesesConstants.OPENPARENTHESES
                                            + ruleRow.InternalName + DataTypeOperatorConstants.CONTAINS + StringFormat.Quotes(ruleRow.Value + DataTypeOperatorConstants.ESCAPEVALUE);
                                    }
                                    else if (ruleRow.Operator == DataTypeOperatorConstants.INVALUE)
                                    {
                                        // IN on multi-valued or text-like types becomes one
                                        // CONTAINS clause per semicolon-separated value, each
                                        // joined with OR.
                                        if (ruleRow.Type == FieldType.Choice.ToString() || ruleRow.Type == FieldType.MultiChoice.ToString() || ruleRow.Type == FieldType.User.ToString()
                                            || ruleRow.Type == FieldType.MultiLookup.ToString() || ruleRow.Type == FieldType.Note.ToString() || ruleRow.Type == FieldType.MultiLineText.ToString() || ruleRow.Type == FieldType.Attachments.ToString() || ruleRow.Type == FieldType.UserMulti.ToString())
                                        {
                                            // Empty entries are skipped, so for example "A;;B;"
                                            // yields clauses only for A and B.
                                            string[] operators = ruleRow.Value.Split(';');
                                            if (operators.Length > 0)
                                            {
                                                foreach (string op in operators)
                                                {
                                                    if (!string.IsNullOrEmpty(op))
                                                    {
                                                        tempRule += relation + ParenthesesConstants.OPENPARENTHESES
                                                            + ruleRow.InternalName + DataTypeOperatorConstants.CONTAINS + StringFormat.Quotes(DataTypeOperatorConstants.ESCAPEVALUE + op + DataTypeOperatorConstants.ESCAPEVALUE) + DataTypeOperatorConstants.OR;
                                                    }
                                                }
                                            }

                                            // TrimEnd removes any trailing run of the characters
                                            // a, n, d and space.
                                            tempRule = tempRule.TrimEnd('a', 'n', 'd', ' ');
                                        }
                                        else
                                        {
                                            tempRule = relation + ParenthesesConstants.OPENPARENTHESES
                                            + ruleRow.InternalName + DataTypeOperatorConstants.CONTAINS + StringFormat.Quotes(DataTypeOperatorConstants.ESCAPEVALUE + ruleRow.Value + DataTypeOperatorConstants.ESCAPEVALUE);
                                        }
                                    }
                                    else if (ruleRow.Operator == DataTypeOperatorConstants.ISNOTEMPTY)
                                    {
                                        // Unlike the other branches, this clause has no opening
                                        // parenthesis and ends with the OR symbol.
                                        tempRule = relation + DataTypeOperatorConstants.NOTOPERATOR + ruleRow.InternalName + DataTypeOperatorConstants.CONTAINS + StringFormat.Quotes(DataTypeOperatorConstants.STARTESCAPEVALUE + ruleRow.Value + DataTypeOperatorConstants.ENDESCAPEVALUE)
                                            + DataTypeOperatorConstants.ANDOPERATOR + ruleRow.InternalName + DataTypeOperatorConstants.NOTEQUALTO + StringFormat.Quotes(ruleRow.Value) + logicalRule;
                                    }
                                    else if (ruleRow.Type == FieldType.DateTime.ToString())
                                    {
                                        DateTime convertedDate = System.DateTime.MinValue;
                                        // The value is read with the invariant culture and treated
                                        // as UTC. If parsing fails, tempRule keeps the value it
                                        // already held.
                                        if (DateTime.TryParse(ruleRow.Value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal
                                           | DateTimeStyles.AdjustToUniversal, out convertedDate))
                                        {
                                            // Only the date part is used, and DateTime.ToString()
                                            // formats it with the current culture.
                                            tempRule = relation + ParenthesesConstants.OPENPARENTHESES
                                                + ruleRow.InternalName + DataTypeOperatorConstants.EQUALTO + ruleRow.Operator + DataTypeOperatorConstants.STIME + convertedDate.Date.ToString() + DataTypeOperatorConstants.ETIME;
                                        }
                                    }
                                    else if (ruleRow.Type == FieldType.Text.ToString() || ruleRow.Type == FieldType.Currency.ToString())
                                    {
                                        tempRule = relation + ParenthesesConstants.OPENPARENTHESES
                                            + ruleRow.InternalName + DataTypeOperatorConstants.EQUALTO + ruleRow.Operator + DataTypeOperatorConstants.VALUE + ruleRow.Value;
                                    }
                                    else if (ruleRow.Type == FieldType.User.ToString())
                                    {
                                        // Only reached when the operator is none of those handled
                                        // above, for example equality on a single-user column.
                                        if (ruleRow.Value.Contains(DataTypeOperatorConstants.HASHSYMBOL))
                                        {
                                            // Everything up to and including the first hash is
                                            // dropped, so "12#jdoe" becomes "jdoe".
                                            ruleRow.Value = ruleRow.Value.Substring(ruleRow.Value.IndexOf(DataTypeOperatorConstants.HASHSYMBOL) + 1);
                                        }

                                        // The remaining value is resolved to a login name through
                                        // the source web before it is quoted.
                                        tempRule = relation + ParenthesesConstants.OPENPARENTHESES
                                            + ruleRow.InternalName + DataTypeOperatorConstants.EQUALTO + ruleRow.Operator + DataTypeOperatorConstants.VALUE + StringFormat.Quotes(_sourceWeb.GetUserLoginName(ruleRow.Value, UserNameQueryType.Guest));
                                    }
                                    else if (ruleRow.Type == FieldType.Boolean.ToString())
                                    {
                                        // An unrecognised value maps to an empty string, which is
                                        // still quoted into the clause.
                                        string booleanValue = GetBooleanValue(ruleRow.Value);
                                        tempRule = relation + ParenthesesConstants.OPENPARENTHESES
                                            + ruleRow.InternalName + DataTypeOperatorConstants.EQUALTO + ruleRow.Operator + DataTypeOperatorConstants.VALUE + StringFormat.Quotes(booleanValue);
                                    }
                                    else if (ruleRow.DisplayName.ToLower() == Labels.FILEREF && ruleRow.Type == FieldType.URL.ToString())
                                    {
                                        // A value with no dot, or with a dot only at position 0,
                                        // gets the wildcard appended: "reports" and ".hidden" do,
                                        // "a.docx" (dot at 1) does not.
                                        if (ruleRow.Value.LastIndexOf('.') <= 0)
                                        {
                                            ruleRow.Value += Labels.ASTERIX;
                                        }

                                        tempRule = relation + ParenthesesConstants.OPENPARENTHESES
                                            + ruleRow.InternalName + DataTypeOperatorConstants.EQUALTO + ruleRow.Operator + DataTypeOperatorConstants.VALUE + StringFormat.Quotes(ruleRow.Value);
                                    }
                                    else
                                    {
                                        tempRule = relation + ParenthesesConstants.OPENPARENTHESES
                                            + ruleRow.InternalName + DataTypeOperatorConstants.EQUALTO + ruleRow.Operator + DataTypeOperatorConstants.VALUE + StringFormat.Quotes(ruleRow.Value);
                                    }

                                    // A clause already in the rule is not added again, so
                                    // duplicate sub-rules leave InternalRule unchanged.
                                    if (row.InternalRule.Contains(tempRule))
                                    {
                                        break;
                                    }

                                    // When the original rule was the OR symbol, the clause is
                                    // followed by OR so the next clause can be chained.
                                    if (string.Equals(internalRule, logicalRule))
                                    {
                                        row.InternalRule = row.InternalRule + tempRule + logicalRule;
                                    }
                                    else
                                    {
                                        row.InternalRule += tempRule;
                                    }

                                    // Only the first column with a matching title and internal
                                    // name adds a clause.
                                    break;
                                }
                                else
                                {
                                    // A mismatch blocks validation for the whole set, and the
                                    // message is appended to any earlier error text.
                                    _doesRuleAllowToValidate = false;
                                    _prepareInternalRuleError += ErrorTextLabels.RULE + row.SubRules.DisplayName + ErrorTextLabels.RULEDATATYPEMISMATCH;
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLevel.Error, Source.TaskRunnerLog, ErrorTextLabels.RULE + row.SubRules.DisplayName + ErrorTextLabels.RULEDATATYPEMISMATCH);
                                    break;
                                }
                            }
                            else
                            {
                                // Reset for each non-matching column, so a match found earlier in
                                // the loop does not survive later columns unless the loop broke.
                                doesRuleExists = false;
                            }
                        }

                        // On sites whose version family is MOSS2007, a missing column is not
                        // reported.
                        if (!doesRuleExists && _sourceList.ParentWeb.Site.VersionFamily == SPVersionFamily.MOSS2007)
                        {
                            doesRuleExists = true;
                        }

                        // This assignment replaces any datatype-mismatch text appended earlier in
                        // _prepareInternalRuleError.
                        if (!doesRuleExists)
                        {
                            _doesRuleAllowToValidate = false;
                            selectCount += 1;
                            // Missing column names are gathered into one comma-separated message,
                            // for example "Col1, Col2", which is rebuilt and logged each time
                            // another is found.
                            if (selectCount == 1)
                            {
                                selectedItems = row.SubRules.DisplayName;
                                _prepareInternalRuleError = ErrorTextLabels.COLUMN + selectedItems + ErrorTextLabels.NOTEXIST;
                            }
                            else
                            {
                                selectedItems = selectedItems + ", " + row.SubRules.DisplayName;
                                _prepareInternalRuleError = ErrorTextLabels.COLUMN + selectedItems + ErrorTextLabels.NOTEXIST;
                            }

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLevel.Error, Source.TaskRunnerLog, _prepareInternalRuleError);
                        }
                    }

                    // Each rule's text is followed by the VALUE constant. The query is rebuilt
                    // from the whole builder on every pass, so it always holds every rule
                    // processed so far.
                    sb.Append(row.InternalRule + DataTypeOperatorConstants.VALUE);
                    _itemConditionQuery = sb.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged and swallowed, leaving _itemConditionQuery with the rules
                // completed before the failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLevel.Error, Source.PrepareItemInternalRuleLog, ex.Message);
            }
        }

        /// <summary>
        /// To Validate DataType of User Defined Column
        /// </summary>
        private bool ValidateDataType(string fieldType, string specifiedType)
        {
            bool isSameDataType = false;

            try
            {
                // The requested rule type selects a group of compatible column types; the column
                // passes if its type is in that group.
                switch (specifiedType)
                {
                    case FieldType.MultiChoice:
                    case FieldType.MultiLineText:
                    case FieldType.Note:
                        if (fieldType == FieldType.MultiChoice || fieldType == FieldType.MultiLineText || fieldType == FieldType.Note)
                        {
                            isSameDataType = true;
                        }

                        break;
                    case FieldType.Choice:
                    case FieldType.MultiLookup:
                        if (fieldType == FieldType.Choice || fieldType == FieldType.MultiLookup)
                        {
                            isSameDataType = true;
                        }

                        break;
                    case FieldType.DateTime:
                        if (fieldType == FieldType.DateTime)
                        {
                            isSameDataType = true;
                        }

                        break;
                    case FieldType.Text:
                    case FieldType.Currency:
                    case FieldType.Number:
                        // Text, Currency and Number rules also accept Calculated columns, although
                        // Calculated is not itself a case.
                        if (fieldType == FieldType.Text || fieldType == FieldType.Currency || fieldType == FieldType.Number || fieldType == FieldType.Calculated)
                        {
                            isSameDataType = true;
                        }

                        break;
                    case FieldType.User:
                    case FieldType.UserMulti:
                    case FieldType.Attachments:
                        if (fieldType == FieldType.User || fieldType == FieldType.UserMulti || fieldType == FieldType.Attachments)
                        {
                            isSameDataType = true;
                        }

                        break;
                    // Any other requested type, including null, is accepted without checking the
                    // column type.
                    default:
                        isSameDataType = true;
                        break;
                }
            }
            catch (Exception ex)
            {
                // Any exception counts as a mismatch, so the caller records a datatype error for
                // that rule.
                isSameDataType = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLevel.Error, Source.ValidateDataTypeLog, ex.Message);
            }

            return isSameDataType;
        }

        /// <summary>
        /// To Convert Boolean Value into 0 / 1
        /// </summary>
        private string GetBooleanValue(string value)
        {
            string booleanValue = string.Empty;

            // Matching is done on the lower-cased input, so "YES" and "yes" give the same result.
            // A null value throws here, and the exception is caught by the caller's try block.
            switch (value.ToLower())
            {
                case Labels.USFALSE:
                case BooleanConstants.BOOLVAL0:
                case Labels.NO:
                    booleanValue = BooleanConstants.BOOLVAL0;
                    break;

                case Labels.USTRUE:
                case BooleanConstants.BOOLVAL1:
                case Labels.YES:
                    booleanValue = BooleanConstants.BOOLVAL1;
                    break;
            }

            // Input that matches none of the cases returns an empty string, not 0.
            return booleanValue;
        }

        /// <summary>
        /// To Prepare the Metadata Rule Filter
        /// </summary>
        private void PrepareMetadataRule()
        {
            // The row is deleted through its own Delete call before the reference is dropped, and
            // only when one exists.
            if (_metadataRuleRow != null)
            {
                _metadataRuleRow.Delete();
                _metadataRuleRow = null;
            }

            if (_metadataRuleTable != null)
            {
                // All rows are removed so the table can be refilled, while the table object itself
                // is kept.
                _metadataRuleTable.Rows.Clear();
            }
        }
    }
}
