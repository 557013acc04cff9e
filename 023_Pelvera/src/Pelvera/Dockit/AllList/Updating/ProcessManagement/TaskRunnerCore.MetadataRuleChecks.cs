/*
 * Evaluates import and delete conditions for one item at a time by loading its metadata into a
 * single scratch row and running the condition text as a DataTable.Select filter.
 * PrepareMetadataRule resets the shared state (_metadataRuleRow, the rows of _metadataRuleTable,
 * _isQualifiedForLastImport and _queryString). PrepareImportConditionQueryForLastImportOption can
 * then rewrite the import condition with dates taken from _metadataRow, so it must run after that
 * reset or its rewrite is lost. The Copy methods create _metadataRuleRow from _metadataRuleTable
 * when needed and fill it from a source row, built-in file values and selected destination fields,
 * but only when an import or delete condition applies. ValidateMetadataRule and ValidateDeleteRule
 * then place that row alone in the table and report whether the filter selects it, while
 * ValidateDataType and GetReferenceField match field types and names against the destination list.
 */
using System;
using System.Data;
using System.Globalization;
using System.Linq;
using Microsoft.SharePoint.Client;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using Pelvera.SharePoint.Remoting.ListManagement;
using Pelvera.Dockit.AllList.Updating.FormManagement;
using System.Data.OleDb;
using System.Xml.XPath;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Logging.ActivityLog;
using Pelvera.Windows.Application;
using Pelvera.DMS;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Reports whether fieldType may be used where specifiedType is expected by comparing
        /// families, not exact values: the text family (single line, multi line, rich text), number
        /// with currency, date-time alone, choice with multi-choice, and lookup with user. For
        /// example, SP_CURRENCY against SP_NUMBER gives true, while SP_DATETIME against SP_NUMBER
        /// gives false. The checks use string ==, so null inputs don't throw, and a null or
        /// unlisted specifiedType falls to the final branch.
        /// </summary>
        bool ValidateDataType(string fieldType, string specifiedType)
        {
            // Stays false unless a branch finds fieldType in the same family, so a mismatch needs
            // no explicit assignment.
            bool ret = false;
            try
            {
                if (specifiedType == Updating.ListManagement.Resources.SP_SINGLELINETEXT ||
                       specifiedType == Updating.ListManagement.Resources.SP_MULTILINETEXT ||
                       specifiedType == Updating.ListManagement.Resources.SP_RICHTEXT)
                {
                    if (fieldType == Updating.ListManagement.Resources.SP_SINGLELINETEXT ||
                        fieldType == Updating.ListManagement.Resources.SP_MULTILINETEXT ||
                        fieldType == Updating.ListManagement.Resources.SP_RICHTEXT)
                        ret = true;
                }
                else if (specifiedType == Updating.ListManagement.Resources.SP_NUMBER ||
                        specifiedType == Updating.ListManagement.Resources.SP_CURRENCY)
                {
                    if (fieldType == Updating.ListManagement.Resources.SP_NUMBER ||
                        fieldType == Updating.ListManagement.Resources.SP_CURRENCY)
                        ret = true;
                }
                else if (specifiedType == Updating.ListManagement.Resources.SP_DATETIME)
                {
                    if (fieldType == Updating.ListManagement.Resources.SP_DATETIME)
                        ret = true;
                }
                else if (specifiedType == Updating.ListManagement.Resources.SP_CHOICE ||
                        specifiedType == Updating.ListManagement.Resources.SP_MULTICHOICE)
                {
                    if (fieldType == Updating.ListManagement.Resources.SP_CHOICE ||
                        fieldType == Updating.ListManagement.Resources.SP_MULTICHOICE)
                        ret = true;
                }
                else if (specifiedType == Updating.ListManagement.Resources.SP_LOOKUP ||
                    specifiedType == Updating.ListManagement.Resources.SP_USER)
                {
                    if (fieldType == Updating.ListManagement.Resources.SP_LOOKUP ||
                        fieldType == Updating.ListManagement.Resources.SP_USER)
                        ret = true;
                }
                else
                {
                    // Any specified type outside the listed families, such as SP_YES_NO, is
                    // accepted whatever fieldType is.
                    ret = true;
                }
            }
            catch (Exception ex1)
            {
                // On an exception the method only logs and returns false, which the caller cannot
                // tell apart from a real mismatch.
                ret = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADCONTROLMANAGER,
                                   Updating.ListManagement.Resources.EC_VALIDATEDATATYPE, ex1.Message);
            }

            return ret;
        }

        /// <summary>
        /// Resets the per-item rule state before a new item is evaluated. Because _metadataRuleRow
        /// is left null, the next Copy method creates a fresh row.
        /// </summary>
        void PrepareMetadataRule()
        {
            try
            {
                // Cleared so that ValidateMetadataRule falls back to the plain import condition
                // unless the last-import rewrite runs again for this item.
                _isQualifiedForLastImport = false;

                if (_metadataRuleRow != null)
                {
                    // The row is removed and the reference dropped, so the next Copy call builds a
                    // new row through NewRow instead of carrying over values from the previous
                    // item.
                    _metadataRuleRow.Delete();
                    _metadataRuleRow = null;
                }

                if (_metadataRuleTable != null)
                {
                    // Removes the row added by the last validation; each validation adds the
                    // current row again.
                    _metadataRuleTable.Rows.Clear();
                }

                // Starts the effective query as the unmodified import condition, which
                // PrepareImportConditionQueryForLastImportOption may then replace.
                _queryString = _importConditionQuery;
            }
            catch (Exception ex)
            {
                // Failures are only logged; reset steps after the one that threw are not
                // performed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADCONTROLMANAGER,
                                   Updating.ListManagement.Resources.EC_PREPAREMETADATARULE, ex.Message);
            }
        }

        /// <summary>
        /// Rewrites the import condition for the last-import option. For each changed column, a
        /// marker made of FORMAT_LESSER (IsCreated columns) or FORMAT_GEATER (other columns) plus
        /// the quoted column name is replaced with a fragment that ends in that column's date from
        /// _metadataRow, formatted with YYYY_MM_DD_HHmmss and closed by SINGLEQUOTE. Each column
        /// works on the already rewritten text, so replacements accumulate across columns, and
        /// string.Replace swaps every occurrence of a marker, not just the first.
        /// </summary>
        void PrepareImportConditionQueryForLastImportOption()
        {
            string query = string.Empty;
            try
            {
                // Works on a local copy so that _queryString changes only once the loop has
                // finished.
                query = _importConditionQuery;
                foreach (ChangedColumn colName in _columnList)
                {
                    // Per-column try: a column missing from _metadataRow, for example, is logged
                    // and skipped while the remaining columns are still processed.
                    try
                    {
                        if (colName.IsCreated)
                        {
                            string key = Updating.ListManagement.Resources.FORMAT_LESSER + StringFormat.Quotes(colName.ColumnName);
                            if (query.Contains(key))
                            {
                                // TryParse sets its out value to DateTime.MinValue on failure, so
                                // the fallback to DateTime.Now has to be assigned again below
                                // rather than relying on this initial value.
                                DateTime lastImportDate = DateTime.Now;
                                // Parsing uses the current culture. A DBNull value becomes an
                                // empty string, fails to parse and so yields the current time.
                                if (!DateTime.TryParse(_metadataRow[colName.ColumnName].ToString(), out lastImportDate))
                                {
                                    lastImportDate = DateTime.Now;
                                }
                                query = query.Replace(key, Updating.ListManagement.Resources.PREPAREIMPORTCONDITIONQUERYFORLASTIMPORTOPTION_PART1 + lastImportDate.ToString(Updating.ListManagement.Resources.YYYY_MM_DD_HHmmss) + Updating.ListManagement.Resources.SINGLEQUOTE); //is qualified additional condition
                                // Set only when a marker was actually found. It tells
                                // ValidateMetadataRule to use _queryString instead of
                                // _importConditionQuery.
                                _isQualifiedForLastImport = true;
                            }
                        }
                        else
                        {
                            // Columns not flagged IsCreated use the FORMAT_GEATER marker and the
                            // PART2 fragment; the date handling is otherwise the same as in the
                            // branch above.
                            string key = Updating.ListManagement.Resources.FORMAT_GEATER + StringFormat.Quotes(colName.ColumnName);
                            if (query.Contains(key))
                            {
                                DateTime lastImportDate = DateTime.Now;
                                if (!DateTime.TryParse(_metadataRow[colName.ColumnName].ToString(), out lastImportDate))
                                {
                                    lastImportDate = DateTime.Now;
                                }
                                query = query.Replace(key, Updating.ListManagement.Resources.PREPAREIMPORTCONDITIONQUERYFORLASTIMPORTOPTION_PART2 + lastImportDate.ToString(Updating.ListManagement.Resources.YYYY_MM_DD_HHmmss) + Updating.ListManagement.Resources.SINGLEQUOTE); //is qualified additional condition
                                _isQualifiedForLastImport = true;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADCONTROLMANAGER,
                                          Updating.ListManagement.Resources.EC_PREPAREIMPORTCONDITIONQUERYFORLASTIMPORTOPTION, ex.Message);
                    }
                }
                // Assigned only after the whole loop, so an exception in the outer try, such as a
                // null _columnList, leaves _queryString at its previous value.
                _queryString = query;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADCONTROLMANAGER,
                                  Updating.ListManagement.Resources.EC_PREPAREIMPORTCONDITIONQUERYFORLASTIMPORTOPTION, ex.Message);
            }
        }

        /// <summary>
        /// Copies a source row into the scratch row by position through ItemArray, so the source's
        /// columns must follow the column order of _metadataRuleTable. A source with more values
        /// than the table has columns throws, and that is logged. Nothing happens when neither the
        /// import nor the delete condition applies, or when the table is null.
        /// </summary>
        void CopyMetadataRowIntoMetadataRuleRow(DataRow metadataRow)
        {
            if (_applyImportCondition || _applyDeleteCondition)
            {
                try
                {
                    if (_metadataRuleTable != null)
                    {
                        // Created from _metadataRuleTable so the row has that table's schema,
                        // which ValidateMetadataRule needs when it adds the row to the same table.
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = _metadataRuleTable.NewRow();
                        }

                        if (metadataRow != null)
                        {
                            _metadataRuleRow.ItemArray = metadataRow.ItemArray;
                        }
                    }
                }
                catch (Exception ex1)
                {
                    // Logged under ADFORMINFO; the scratch row may already exist even though the
                    // copy failed.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADFORMINFO,
                                       Updating.ListManagement.Resources.EC_COPYMETADATAROWINTOMETADATARULEROW, ex1.Message);
                }
            }
        }

        /// <summary>
        /// Writes the built-in item values into the scratch row under fixed column names, on top of
        /// whatever the other Copy methods put there. Each date is shifted back by UserHourOffset
        /// through AddMinutes and stored twice: once as a current-culture short date string and
        /// once as a YYYY_MM_DD_HHmmss string. For example, with an offset of 60, a created time of
        /// 00:30 is stored as 23:30 on the previous day, so the short date also moves back a day.
        /// </summary>
        void CopyDefaultValueIntoMetadataRuleRow(DateTime timeCreated, DateTime timeModified, double fileSize, string itemName,
                                                 string fileContentTypeName, string fileApprovalStatus, string fileType,
                                                 string fileCreatedBy, string fileModifiedBy, string listType, string baseType, bool isFolder)
        {
            DateTime createdDate = DateTime.MinValue;
            DateTime modifiedDate = DateTime.MinValue;
            if (_applyImportCondition || _applyDeleteCondition)
            {
                try
                {
                    if (_metadataRuleTable != null)
                    {
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = _metadataRuleTable.NewRow();
                        }

                        createdDate = timeCreated.AddMinutes(-(_destinationList.UserHourOffset));
                        modifiedDate = timeModified.AddMinutes(-(_destinationList.UserHourOffset));

                        _metadataRuleRow[Updating.ListManagement.Resources.SP_CREATED_DATE] = createdDate.ToShortDateString();
                        _metadataRuleRow[Updating.ListManagement.Resources.SP_MODIFIED_DATE] = modifiedDate.ToShortDateString();

                        // With no item name, both date-time columns get DateTime.MinValue as
                        // formatted text instead of the shifted times, while the short date
                        // columns above still hold the shifted dates.
                        if (string.IsNullOrEmpty(itemName))
                        {
                            _metadataRuleRow[Updating.ListManagement.Resources.SP_CREATED_DATE_TIME] = DateTime.MinValue.ToString(Updating.ListManagement.Resources.YYYY_MM_DD_HHmmss);
                            _metadataRuleRow[Updating.ListManagement.Resources.SP_MODIFIED_DATE_TIME] = DateTime.MinValue.ToString (Updating.ListManagement.Resources.YYYY_MM_DD_HHmmss);                            
                        }
                        else
                        {
                            _metadataRuleRow[Updating.ListManagement.Resources.SP_CREATED_DATE_TIME] = createdDate.ToString(Updating.ListManagement.Resources.YYYY_MM_DD_HHmmss);
                            _metadataRuleRow[Updating.ListManagement.Resources.SP_MODIFIED_DATE_TIME] = modifiedDate.ToString(Updating.ListManagement.Resources.YYYY_MM_DD_HHmmss);
                        }

                        _metadataRuleRow[Updating.ListManagement.Resources.SP_FILE_SIZE] = GetSizeFromBytesToKB(fileSize);

                        // Both name columns are emptied first, so a reused row never keeps the
                        // previous item's name in the column this item does not set.
                        _metadataRuleRow[Updating.ListManagement.Resources.SP_FILE_LEAF_NAME] = string.Empty;
                        _metadataRuleRow[Updating.ListManagement.Resources.SP_FILE_DIR_NAME] = string.Empty; //folder path

                        // A folder's name goes to the directory column and a file's name to the
                        // leaf column; the other column stays empty.
                        if (isFolder)
                        {
                            _metadataRuleRow[Updating.ListManagement.Resources.SP_FILE_DIR_NAME] = itemName; //folder path
                        }
                        else
                        {
                            _metadataRuleRow[Updating.ListManagement.Resources.SP_FILE_LEAF_NAME] = itemName;
                        }

                        _metadataRuleRow[Updating.ListManagement.Resources.SP_CONTENT_TYPE_NAME] = fileContentTypeName;
                        _metadataRuleRow[Updating.ListManagement.Resources.SP_APPROVAL_STATUS] = fileApprovalStatus; //file level approval status

                        _metadataRuleRow[Updating.ListManagement.Resources.SP_CREATED_BY] = fileCreatedBy;
                        _metadataRuleRow[Updating.ListManagement.Resources.SP_MODIFIED_BY] = fileModifiedBy;
                        _metadataRuleRow[Updating.ListManagement.Resources.SP_FILE_TYPE] = fileType;

                        _metadataRuleRow[Updating.ListManagement.Resources.SP_FILESYSTEMOBJECT_TYPE] = listType;
                        _metadataRuleRow[Updating.ListManagement.Resources.SP_BASE_TYPE] = baseType;
                    }
                }
                catch (Exception ex1)
                {
                    // Any failure, such as a column name missing from the table, stops the
                    // remaining assignments and is only logged; values written before it stay in
                    // the row.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADFORMINFO,
                                       Updating.ListManagement.Resources.EC_COPYDEFAULTVALUEINTOMETADATARULEROW, ex1.Message);
                }
            }
        }

        // For Folder
        void CopyCustomColumnsIntoMetadataRuleRow(ListFolder folder)
        {
            // Fills one column per selected destination field, named InternalName plus
            // FORMAT_VALUE, from the folder's properties, skipping DMS_IS_UPDATE_SKIPPED. Values
            // are converted by field type: dates are parsed as UTC and shifted back by
            // UserHourOffset minutes into a short date string, currency and number become doubles,
            // yes/no becomes TRUE_CONST or FALSE_CONST, and every other type is stored in its
            // string form.
            DateTime date = DateTime.MinValue;

            if (_applyImportCondition || _applyDeleteCondition)
            {
                try
                {
                    if (_metadataRuleTable != null)
                    {
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = _metadataRuleTable.NewRow();
                        }

                        // Fields are processed in list order and there is no per-field try, so the
                        // first exception ends the loop, for example double.Parse on non-numeric
                        // text or ToString on a null property. Fields written before it keep their
                        // new values, and later ones keep whatever the row already held.
                        foreach (Dockit.AllList.Updating.ListManagement.Field field in _destinationList.Fields)
                        {
                            if (field.SelectedForImport && field.InternalName != Updating.ListManagement.Resources.DMS_IS_UPDATE_SKIPPED)
                            {
                                if (field.Type == Updating.ListManagement.Resources.SP_DATETIME)
                                {
                                    // AssumeUniversal with AdjustToUniversal reads text without a
                                    // time zone as UTC and returns a UTC value, so the
                                    // UserHourOffset shift is the only adjustment applied. For
                                    // example, a time of 00:30 with an offset of 60 lands on the
                                    // previous day's short date.
                                    if (DateTime.TryParse(folder.Properties[field.InternalName].ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out date))
                                    {
                                        _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = date.AddMinutes(-(_destinationList.UserHourOffset)).ToShortDateString();
                                    }
                                    else
                                    {
                                        // An unparseable or empty value stores DateTime.MinValue
                                        // as a DateTime object, not as a short date string like
                                        // the parsed case.
                                        _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = DateTime.MinValue;
                                    }

                                }
                                else if (field.Type == Updating.ListManagement.Resources.SP_CURRENCY)
                                {
                                    // An empty value stores the integer 0, whereas the number
                                    // branch below stores 0.0.
                                    if (!string.IsNullOrEmpty(folder.Properties[field.InternalName].ToString()))
                                    {
                                        // Currency is kept as a double, so any fractional amount
                                        // is preserved.
                                        _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = double.Parse(folder.Properties[field.InternalName].ToString());
                                    }
                                    else
                                    {
                                        _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = 0;
                                    }
                                }
                                else if (field.Type == Updating.ListManagement.Resources.SP_NUMBER)
                                {
                                    if (!string.IsNullOrEmpty(folder.Properties[field.InternalName].ToString()))
                                    {
                                        // double.Parse uses the current culture, so decimal
                                        // separators follow the machine's settings, and
                                        // non-numeric text throws.
                                        _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = double.Parse(folder.Properties[field.InternalName].ToString());
                                    }
                                    else
                                    {
                                        _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = 0.0;
                                    }
                                }
                                else if (field.Type == Updating.ListManagement.Resources.SP_YES_NO) //bool type
                                {
                                    // Only text equal to NUMBER_ONE counts as true. Any other
                                    // non-empty text becomes FALSE_CONST, and empty text is stored
                                    // as EMPTY_STRING rather than false.
                                    if (!string.IsNullOrEmpty(folder.Properties[field.InternalName].ToString()))
                                    {
                                        if (folder.Properties[field.InternalName].ToString() == Updating.ListManagement.Resources.NUMBER_ONE)
                                        {
                                            _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = Updating.ListManagement.Resources.TRUE_CONST;
                                        }
                                        else
                                        {
                                            _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = Updating.ListManagement.Resources.FALSE_CONST;
                                        }
                                    }
                                    else
                                    {
                                        _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = Updating.ListManagement.Resources.EMPTY_STRING;
                                    }
                                }
                                else
                                {
                                    // Every type not handled above is stored as the property's
                                    // ToString result, with no conversion.
                                    _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = folder.Properties[field.InternalName].ToString();
                                }
                            }
                        }
                    }
                }
                catch (Exception ex1)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADFORMINFO,
                                       Updating.ListManagement.Resources.EC_COPYCUSTOMCOLUMNSINTOMETADATARULEROW, ex1.Message);
                }
            }
        }

        //For ListItem
        void CopyCustomListItemColumnsIntoMetadataRuleRow(Dockit.AllList.Updating.ListManagement.ListItem item)
        {
            // Uses the same per-type conversion as CopyCustomColumnsIntoMetadataRuleRow, but reads
            // the list item's Properties and first checks that they exist.
            DateTime date = DateTime.MinValue;

            if (_applyImportCondition || _applyDeleteCondition)
            {
                try
                {
                    if (_metadataRuleTable != null)
                    {
                        if (_metadataRuleRow == null)
                        {
                            _metadataRuleRow = _metadataRuleTable.NewRow();
                        }

                        // With null Properties nothing is written and the item ID is logged; the
                        // row keeps the values from earlier Copy calls.
                        if (item.Properties != null)
                        {
                            foreach (Dockit.AllList.Updating.ListManagement.Field field in _destinationList.Fields)
                            {
                                if (field.SelectedForImport && field.InternalName != Updating.ListManagement.Resources.DMS_IS_UPDATE_SKIPPED)
                                {
                                    if (field.Type == Updating.ListManagement.Resources.SP_DATETIME)
                                    {
                                        if (DateTime.TryParse(item.Properties[field.InternalName].ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out date))
                                        {
                                            _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = date.AddMinutes(-(_destinationList.UserHourOffset)).ToShortDateString();
                                        }
                                        else
                                        {
                                            _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = DateTime.MinValue;
                                        }

                                    }
                                    else if (field.Type == Updating.ListManagement.Resources.SP_CURRENCY)
                                    {
                                        if (!string.IsNullOrEmpty(item.Properties[field.InternalName].ToString()))
                                        {
                                            _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = double.Parse(item.Properties[field.InternalName].ToString());
                                        }
                                        else
                                        {
                                            _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = 0;
                                        }
                                    }
                                    else if (field.Type == Updating.ListManagement.Resources.SP_NUMBER)
                                    {
                                        if (!string.IsNullOrEmpty(item.Properties[field.InternalName].ToString()))
                                        {
                                            _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = double.Parse(item.Properties[field.InternalName].ToString());
                                        }
                                        else
                                        {
                                            _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = 0.0;
                                        }
                                    }
                                    else if (field.Type == Updating.ListManagement.Resources.SP_YES_NO) //bool type
                                    {
                                        if (!string.IsNullOrEmpty(item.Properties[field.InternalName].ToString()))
                                        {
                                            if (item.Properties[field.InternalName].ToString() == Updating.ListManagement.Resources.NUMBER_ONE)
                                            {
                                                _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = Updating.ListManagement.Resources.TRUE_CONST;
                                            }
                                            else
                                            {
                                                _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = Updating.ListManagement.Resources.FALSE_CONST;
                                            }
                                        }
                                        else
                                        {
                                            _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = Updating.ListManagement.Resources.EMPTY_STRING;
                                        }
                                    }
                                    else
                                    {
                                        _metadataRuleRow[field.InternalName + Updating.ListManagement.Resources.FORMAT_VALUE] = item.Properties[field.InternalName].ToString();
                                    }
                                }
                            }
                        }
                        else
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADFORMINFO,
                                               Updating.ListManagement.Resources.EC_COPYCUSTOMLISTITEMCOLUMNSINTOMETADATARULEROW, item.ID, Updating.ListManagement.Resources.ITEMPROPERTY_NULL);
                        }
                    }
                }
                catch (Exception ex1)
                {
                    // The item ID is put in front of the exception message so the log shows which
                    // item failed.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADFORMINFO,
                                       Updating.ListManagement.Resources.EC_COPYCUSTOMLISTITEMCOLUMNSINTOMETADATARULEROW, item.ID + Updating.ListManagement.Resources.HASHTAG_TOSTRING + ex1.Message);
                }
            }
        }

        /// <summary>
        /// Decides whether the current item meets the active condition by placing _metadataRuleRow
        /// alone in _metadataRuleTable and running the condition as a Select filter: one matching
        /// row means Satisfied, none means NotSatisfied. ErrorOccurred is returned when the table
        /// is null, when the chosen condition is an empty string, when a remove-deleted task has an
        /// action other than Add, UpdateAll or Delete, and when Select throws.
        /// </summary>
        MetadataRuleValidationResult ValidateMetadataRule(out string validationError)
        {
            MetadataRuleValidationResult result = MetadataRuleValidationResult.ErrorOccurred;
            validationError = Updating.ListManagement.Resources.EMPTY_STRING;

            if (_metadataRuleTable != null)
            {
                try
                {
                    // Clearing first detaches the row added by the previous call, because adding a
                    // row that already belongs to the table would throw.
                    _metadataRuleTable.Rows.Clear();

                    // If no Copy method built a row, the table stays empty and any non-empty
                    // condition yields NotSatisfied.
                    if (_metadataRuleRow != null)
                    {
                        _metadataRuleTable.Rows.Add(_metadataRuleRow);
                        _metadataRuleRow.AcceptChanges();
                    }

                    // Remove-deleted tasks pick the condition by action: Add and UpdateAll use the
                    // import condition, and Delete uses the delete condition. These tasks never
                    // use the last-import rewrite.
                    if (_taskType == Updating.ListManagement.Resources.TASK_REMOVE_DELETED)
                    {
                        if (_action == ItemActionOptions.Add || _action == ItemActionOptions.UpdateAll)
                        {
                            if (_importConditionQuery != string.Empty)
                            {
                                // Select evaluates the raw condition text against the row's
                                // columns. Every column named in the condition must exist in
                                // _metadataRuleTable, and the text must parse as a filter
                                // expression, or Select throws.
                                DataRow[] rows = _metadataRuleTable.Select(_importConditionQuery);

                                // The table holds at most one row, so a length of 1 means the
                                // filter kept this item.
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
                        else if (_action == ItemActionOptions.Delete)
                        {
                            if (_deleteConditionQuery != string.Empty)
                            {
                                DataRow[] rows = _metadataRuleTable.Select(_deleteConditionQuery);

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
                    }
                    else
                    {
                        if (_importConditionQuery != string.Empty)
                        {
                            DataRow[] rows;
                            // For other tasks, the rewritten _queryString is used only when
                            // PrepareImportConditionQueryForLastImportOption found a marker for
                            // this item.
                            if (_isQualifiedForLastImport)
                            {
                                rows = _metadataRuleTable.Select(_queryString);
                            }
                            else
                            {
                                rows = _metadataRuleTable.Select(_importConditionQuery);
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
                }
                catch (Exception ex1)
                {
                    result = MetadataRuleValidationResult.ErrorOccurred;
                    // validationError is set only on this path; every other outcome leaves it as
                    // EMPTY_STRING.
                    validationError = Updating.ListManagement.Resources.MESSAGE_ERROR_VALIDATING_METADATA_RULE + ex1.Message;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADFORMINFO,
                                       Updating.ListManagement.Resources.EC_VALIDATEMETADATARULE, ex1.Message,_importConditionQuery);
                }
            }

            return result;
        }

        /// <summary>
        /// Evaluates only the delete condition, with the same one-row Select check as
        /// ValidateMetadataRule. It applies to remove-deleted tasks only; for any other task type,
        /// or for an empty delete condition, the result stays ErrorOccurred and nothing is logged.
        /// </summary>
        MetadataRuleValidationResult ValidateDeleteRule(out string validationError)
        {
            MetadataRuleValidationResult result = MetadataRuleValidationResult.ErrorOccurred;
            validationError = Updating.ListManagement.Resources.EMPTY_STRING;

            if (_metadataRuleTable != null)
            {
                try
                {
                    _metadataRuleTable.Rows.Clear();

                    if (_metadataRuleRow != null)
                    {
                        _metadataRuleTable.Rows.Add(_metadataRuleRow);
                        _metadataRuleRow.AcceptChanges();
                    }

                    if (_taskType == Updating.ListManagement.Resources.TASK_REMOVE_DELETED)
                    {
                        if (_deleteConditionQuery != string.Empty)
                        {
                            DataRow[] rows = _metadataRuleTable.Select(_deleteConditionQuery);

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
                }
                catch (Exception ex1)
                {
                    result = MetadataRuleValidationResult.ErrorOccurred;
                    validationError = Updating.ListManagement.Resources.MESSAGE_ERROR_VALIDATING_METADATA_RULE + ex1.Message;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADFORMINFO,
                                       Updating.ListManagement.Resources.EC_VALIDATEDELETERULE, ex1.Message,_importConditionQuery);
                }
            }

            return result;
        }

        /// <summary>
        /// Finds the first destination field whose Name matches columName, ignoring case under the
        /// invariant culture. A field matches either when its Name equals the trimmed columName, or
        /// when its Name with every SP_UNDERSCORE removed equals the untrimmed columName. Returns
        /// null when nothing matches or when _destinationList is null.
        /// </summary>
        Dockit.AllList.Updating.ListManagement.Field GetReferenceField(string columName)
        {
            Dockit.AllList.Updating.ListManagement.Field objField = null;
            try
            {
                if (_destinationList != null)
                {
                    foreach (Dockit.AllList.Updating.ListManagement.Field field in _destinationList.Fields)
                    {
                        // A failure on one field is logged and the search moves on. A null
                        // columName makes Trim throw for every field, so each field is logged and
                        // null is returned.
                        try
                        {
                            if (String.Compare(field.Name, columName.Trim(), true, CultureInfo.InvariantCulture) == 0
                                || String.Compare(field.Name.Replace(Updating.ListManagement.Resources.SP_UNDERSCORE, Updating.ListManagement.Resources.EMPTY_STRING), columName, true, CultureInfo.InvariantCulture) == 0)
                            {
                                objField = field;
                                break;
                            }

                        }
                        catch (Exception ex1)
                        {
                            objField = null;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADCONTROLMANAGER,
                            Updating.ListManagement.Resources.EC_GETREFERENCEFIELD, Updating.ListManagement.Resources.EXCEPTION_REFERENCE_FIELD, ex1.Message);
                        }
                    }
                }
            }
            catch (Exception ex1)
            {
                objField = null;

                ErrorLog.ActiveErrorLogWriter.WriteToLog(Updating.ListManagement.Resources.ADCONTROLMANAGER,
                                   Updating.ListManagement.Resources.EC_GETREFERENCEFIELD, ex1.Message);
            }

            return objField;
        }
    }
}
