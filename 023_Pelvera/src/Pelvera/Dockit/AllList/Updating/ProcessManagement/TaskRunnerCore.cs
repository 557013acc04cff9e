/*
 * Builds what a task uses to decide which items to update or delete. It makes a DataTable schema
 * whose columns end in "Formula", plus a fixed set of file columns, and condition strings from the
 * task's update and delete rules. PrepareMetadataRuleTableStructure creates the table from the
 * metadata table's schema and calls the two query builders. Those builders write
 * _importConditionQuery and _deleteConditionQuery, and set _applyImportConditionForFolders to say
 * whether the conditions may apply to folders. PrepareCustomMetadataRuleTableStructure adds a
 * column for each active destination mapping, and PrepareInternalRuleForUserDefinedColumn turns
 * structured sub-rules into rule text and validates them. Every method logs and swallows its
 * exceptions rather than throwing.
 */
#pragma warning disable C1591
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web.Services;
using System.Data;
using System.IO;
using System.Globalization;
using System.ComponentModel;
using System.Windows.Forms;
using Pelvera.DMS.Exporting;
using Pelvera.DMS.Exporting.APISchema;
using Pelvera.DMS.Exporting.ClientObjects;
using Pelvera.DMS.Exporting.Mapping;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Controls;
using Pelvera.XPlica.Exporting;
using Pelvera.Web.ActiveControls;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.Dockit.AllList.Updating.Tasks;
using Pelvera.Dockit.AllList.Updating.Tasks.Schema;
using Pelvera.Dockit.AllList.Updating.ControlsPlus;
using Pelvera.DocKIT.AllList.Updating.Schema;
using Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResultTableAdapters;
using Pelvera.DocKIT.AllList.Updating.Schema.APISchemaTableAdapters;
using Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettingsTableAdapters;
using Pelvera.DocKIT.AllList.Updating.Schema.ExternalContentTypeTableAdapters;
using Pelvera.Dockit.AllList.Updating;
using Pelvera.Dockit.AllList.Updating.Properties;
using Pelvera.DMS;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Variables
        /// <summary>
        /// Copied from the update rule settings when the rule table is prepared; with the delete
        /// flag below it decides whether the rule table is built at all.
        /// </summary>
        private bool _applyImportCondition = false;
        private bool _applyDeleteCondition = false;
        /// <summary>
        /// Set by the query builders: true only when no processed rule tests a "…Formula" column
        /// and folder content types are not ignored.
        /// </summary>
        private bool _applyImportConditionForFolders = false;
        private string _queryString;
        private bool _isQualifiedForLastImport = false;
        private object _previousObject;
        private RemoteObjectType _previousObjectType;
        private string _error = string.Empty;
        private bool isFormulaError = false;
        private bool _doesContainMetadataExtractionError = false;
        private TaskSettings _taskSettings;
        /// <summary>
        /// Its schema is cloned into the rule table, and its column names are checked when a rule
        /// uses the Changed operator.
        /// </summary>
        private DataTable _metadataTable;
        private DataTable _folderMetadataTable;
        private DataTable _fileMetadataTable;
        private List<DataColumn> _metadataColumns;
        private List<string> _SpecificValueColumns;
        private List<string> _FunctionValueColumns;
        /// <summary>
        /// Schema-only table used for rule evaluation; it is built only when an update or delete
        /// condition is enabled and otherwise stays null.
        /// </summary>
        private DataTable _metadataRuleTable;
        private DataRow _metadataRuleRow;
        private ListDetailsCache _listCache;
        private Pelvera.XPlica.Exporting.SOM.SPMetadataRemoteUpdater _x64updater;
        private Dictionary<string, Pelvera.XPlica.Exporting.XPlicaListManagement12.SPGlobalAudience> _globalAudiences;
        private Dictionary<string, LobIDCache> _lobIDCacheHandler;
        private Pelvera.DMS.Controls.MappingSettings _mappingSettings;
        private Pelvera.DMS.Controls.PermissionsMappingSettings _permissionMappingSettings;
        private bool _doesRuleAllowToImport;
        private bool _isSystemUsersError;
        private bool _isMandatoryMetadataError;
        private bool _isMetatdataEntryAvailable;
        private bool _isMetadataError;
        private bool _isContentTypeError;
        private bool _isCreatedDateError;
        private bool _isContentApprovalError;
        private bool _isModifiedDateError;
        private bool _isCreatedByError;
        private bool _isModifiedByError;
        private bool _haswarning = false;
        private double _fileSize;
        private DataRow _metadataRow;
        private bool _doesItemContainsBDCField = false;
        private string _FunctionerrorMessage = "";
        private StreamWriter _activityLogWriter;
        private StreamWriter _errorActivityLogWriter;
        private StreamWriter _metadataErrorActivityLogWriter;
        private string _activityLogPath;
        private bool _isTaskCancelled;
        private bool _isFirstMetadataErrorEntry = true;
        private ExportProcessResult _exportProcessResult;
        private ExportProcessResult.TaskProcessDetailsDataTable _taskProcessDetailTable;
        private ExportProcessResult.ListProcessStatisticsDataTable _listItemProcessCountTable;
        private ExportProcessResult.ListProcessStatisticsRow _listItemProcessCountRow;
        private int _previousActionResult;
        private int _samePreviousActionResultCount;
        private double _overallPercentageCompleted;
        private LibrarySettings _librarySettingsSet;
        private LibrarySettings.ExportLibraryPairDataTable _libraryPairTable;
        private LibrarySettings.LibraryDataTable _libraryTable;
        private LibrarySettings.AssociatedFieldDataTable _associatedFieldTable;
        private LibrarySettings.ContentTypeDataTable _contentTypeTable;
        private LibrarySettings.LibraryColumnDataTable _libraryColumnTable;
        private LibrarySettings.ExternalContentTypeDataTable _externalContentTypeTable;
        private int _sourceIndex;
        private int _actionResult;
        private string _actionName;
        private string _actionSource;
        private string _actionDestination;
        private string _actionRemarks;
        private string _actionInfo;
        private string _actionStatus;
        private DateTime _actionTime;
        private string _actionDestinationFileVersion;
        private int _percentageCompleted;
        private double _totalSize;
        private double _exportedSize;
        private object _remoteObject;
        private RemoteObjectType _objectType;
        private int _totalFiles;
        private int _folderErrors;
        private int _fileErrors;
        private int _folderIgnored;
        private int _filesIgnored;
        private int _filesUpdated;
        private int _totalFileVersions;
        private int _fileVersionsCreated;
        private int _totalFolders;
        private int _foldersCreated;
        private int _filesOverwritten;
        private int _itemsCreated;
        private int _itemsDeleted;
        private int _folderDeleted;
        private int _totalErrors;
        private int _overallErrors;

        private UpdateResult _updateResult;

        private long _importSourceIndex;
        private long _importSourceCount;
        private double _overallProgressIndex;
        #endregion

        /// <summary>
        /// PrepareCustomMetadataRuleTableStructure only adds columns once the table created here
        /// exists.
        /// </summary>
        private void PrepareMetadataRuleTableStructure()
        {
            try
            {
                _applyImportCondition = _taskSettings.UpdateRuleSettings.ApplyImportCondition;
                _applyDeleteCondition = _taskSettings.DeleteRuleSettings.ApplyImportCondition;
                // When neither condition is enabled, the method leaves _metadataRuleTable and both
                // query strings as they were.
                if (_applyImportCondition || _applyDeleteCondition)
                {
                    _metadataRuleTable = new DataTable();
                    if (_metadataTable != null)
                    {
                        // Clone copies only the column schema, not rows. Renaming every cloned
                        // column with a "Formula" suffix, e.g. "Project" to "ProjectFormula",
                        // keeps rule columns apart from the fixed names added next.
                        _metadataRuleTable = _metadataTable.Clone();
                        foreach (DataColumn dc in _metadataRuleTable.Columns)
                        {
                            dc.ColumnName = dc.ColumnName + "Formula";
                        }
                    }
                    // Columns.Add throws if a name already exists; that exception skips the
                    // rule-string building below and is logged by the outer catch.
                    _metadataRuleTable.Columns.Add(new DataColumn("CreatedDate", typeof(DateTime)));
                    _metadataRuleTable.Columns.Add(new DataColumn("ExpirationDate", typeof(DateTime)));
                    _metadataRuleTable.Columns.Add(new DataColumn("ModifiedDate", typeof(DateTime)));
                    _metadataRuleTable.Columns.Add(new DataColumn("FrozenDate", typeof(DateTime)));
                    _metadataRuleTable.Columns.Add(new DataColumn("FileSize", typeof(double)));
                    _metadataRuleTable.Columns.Add(new DataColumn("DocumentName", typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn("FileName", typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn("Title", typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn("Version", typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn("ContentType", typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn("ApprovalStatus", typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn("ApprovalComment", typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn("CreatedBy", typeof(string)));
                    _metadataRuleTable.Columns.Add(new DataColumn("ModifiedBy", typeof(string)));
                    // A failure in either builder is logged here, and the table built above is
                    // kept.
                    try
                    {
                        _ = _taskSettings.UpdateRuleSettings;
                        List<UpdateRules> _rules = _taskSettings.metadataRules;
                        _ = _taskSettings.DeleteRuleSettings;
                        List<DeleteRules> _deleteRules = _taskSettings.deleteRules;
                        // The update and delete rules are turned into separate condition strings.
                        // Both builders reset and then set _applyImportConditionForFolders, so
                        // when both lists are present the update result is kept and combined
                        // with the delete one.
                        bool applyImportConditionForUpdate = true;
                        // With only delete rules, the folder flag comes solely from the delete
                        // builder, since the update value defaults to true; with neither list, the
                        // flag keeps whatever value it had before.
                        if (_rules != null && _rules.Count > 0)
                        {
                            PrepareUpdateQueryString(_rules);
                            applyImportConditionForUpdate = _applyImportConditionForFolders;
                        }
                        if (_deleteRules != null && _deleteRules.Count > 0)
                        {
                            PrepareDeleteQueryString(_deleteRules);
                            _applyImportConditionForFolders = _applyImportConditionForFolders && applyImportConditionForUpdate;
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.FileName, Strings.SectionPrepare, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are logged and not rethrown, so callers go on with the table however
                // far it got.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.FileName, Strings.SectionPrepare, ex.Message);
            }
        }

        /// <summary>
        /// Joins each rule's InternalRule text into _importConditionQuery, one rule per line, and
        /// writes text for Changed sub-rules that have none yet. For rules R1 and R2 the result is
        /// R1, a newline, then R2, trimmed at both ends.
        /// </summary>
        private void PrepareUpdateQueryString(List<UpdateRules> rules)
        {
            try
            {
                StringBuilder queryString = new StringBuilder();
                // Reset to true so that only the rules in this call can clear it.
                _applyImportConditionForFolders = true;
                foreach (UpdateRules rule in rules)
                {
                    if (!string.IsNullOrEmpty(rule.InternalRule))
                    {
                        queryString.Append(rule.InternalRule + System.Environment.NewLine);
                        // Only the first bracketed name is inspected. A rule without "]", or with
                        // "]" before "[", gives a negative length. Substring then throws, and the
                        // catch ends the loop.
                        int r_startIndex = rule.InternalRule.IndexOf("[");
                        int r_endIndex = rule.InternalRule.IndexOf("]");
                        string columnValue = rule.InternalRule.Substring(r_startIndex + 1, (r_endIndex - (r_startIndex + 1))).Trim();
                        // Example: "[ProjectFormula] = 'A'" yields ProjectFormula, which ends in
                        // "Formula", so folder conditions are turned off; "[FileSize] > 10" leaves
                        // the flag unchanged.
                        if (columnValue.EndsWith("Formula", StringComparison.InvariantCultureIgnoreCase)
                            && columnValue != "DocumentName"
                            && columnValue != "ContentType"
                            && columnValue != "FileName"
                            && columnValue != "FileSize")
                        {
                            _applyImportConditionForFolders = false;
                        }
                    }
                    else
                    {
                        // A rule with empty text whose sub-rule operator is not Changed adds
                        // nothing to the query; a null SubRules throws and is logged.
                        if (rule.SubRules.Operator == Constants.Changed)
                        {
                            var subrule = rule.SubRules;
                            if (subrule.InternalName == "CreatedDate")
                            {
                                // _columnList records which date column a Changed rule watches:
                                // true for the created date, false for the modified date.
                                _columnList.Add(new ChangedColumn(subrule.Value, true));
                            }
                            else if (subrule.InternalName == "ModifiedDate")
                            {
                                _columnList.Add(new ChangedColumn(subrule.Value, false));
                            }
                            // The built text is written back to the rule, so the rule object
                            // passed in is changed, and a later call takes the non-empty branch
                            // above.
                            rule.InternalRule = subrule.Relation + "[" + subrule.InternalName + "]" + " " + StringFormat.Quotes(subrule.Value);
                            queryString.Append(rule.InternalRule + System.Environment.NewLine);
                        }
                    }
                    // Applied after every rule, so once a rule is processed, ignoring folder
                    // content types clears the flag whatever the rules test.
                    _applyImportConditionForFolders = _applyImportConditionForFolders
                                                        && _taskSettings.Metadata.FolderContentTypeOption != ExportFolderContetntTypeOption.Ignore;
                    // Rewritten after each rule, so after an exception it still holds the rules
                    // processed before it.
                    _importConditionQuery = queryString.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.FileName, Strings.SectionPrepare, ex.Message);
            }
        }

        /// <summary>
        /// Works like PrepareUpdateQueryString but for delete rules and _deleteConditionQuery; it
        /// has no sub-rule handling and uses rule text only as it already stands.
        /// </summary>
        private void PrepareDeleteQueryString(List<DeleteRules> rules)
        {
            try
            {
                StringBuilder queryString = new StringBuilder();
                _applyImportConditionForFolders = true;
                foreach (DeleteRules rule in rules)
                {
                    // Appended before the emptiness check, so an empty or null rule adds a bare
                    // newline; Trim removes such lines only at the ends.
                    queryString.Append(rule.InternalRule + System.Environment.NewLine);
                    if (!string.IsNullOrEmpty(rule.InternalRule))
                    {
                        int r_startIndex = rule.InternalRule.IndexOf("[");
                        int r_endIndex = rule.InternalRule.IndexOf("]");
                        string columnValue = rule.InternalRule.Substring(r_startIndex + 1, (r_endIndex - (r_startIndex + 1))).Trim();
                        if (columnValue.EndsWith("Formula", StringComparison.InvariantCultureIgnoreCase)
                             && columnValue != "DocumentName"
                            && columnValue != "ContentType"
                            && columnValue != "FileName"
                            && columnValue != "FileSize")
                        {
                            _applyImportConditionForFolders = false;
                        }
                    }
                    // Clears the flag when folder content types are ignored, as in the update
                    // builder.
                    _applyImportConditionForFolders = _applyImportConditionForFolders
                                                            && _taskSettings.Metadata.FolderContentTypeOption != ExportFolderContetntTypeOption.Ignore;
                    _deleteConditionQuery = queryString.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.FileName, Strings.SectionPrepare, ex.Message);
            }
        }

        /// <summary>
        /// Adds one "&lt;InternalName&gt;Formula" column per active destination mapping that lacks
        /// one, so rules on user-defined columns have a typed column to test. Does nothing until
        /// PrepareMetadataRuleTableStructure has created the table.
        /// </summary>
        private void PrepareCustomMetadataRuleTableStructure()
        {
            try
            {
                if (_metadataRuleTable != null)
                {
                    foreach (ColumnMappingList.Column mapping in _destinationList)
                    {
                        // The Contains check keeps columns already cloned from the metadata table
                        // and avoids a duplicate-name exception; Attachments and inactive mappings
                        // get no column. Example: an active date mapping "Due" adds "DueFormula"
                        // typed DateTime.
                        if (mapping.IsActive && mapping.InternalName != "Attachments" && (!_metadataRuleTable.Columns.Contains(mapping.InternalName + "Formula")))
                        {
                            if (mapping.Type == ExportSourceType.DateTimeField)
                            {
                                _metadataRuleTable.Columns.Add(new DataColumn(mapping.InternalName + "Formula", typeof(DateTime)));
                            }
                            else if (mapping.Type == ExportSourceType.NumberField)
                            {
                                // Number fields are typed as double here, so decimal values can be
                                // held in this column.
                                _metadataRuleTable.Columns.Add(new DataColumn(mapping.InternalName + "Formula", typeof(double)));
                            }
                            else if (mapping.Type == ExportSourceType.CurrencyField)
                            {
                                // Currency shares the double type with number fields.
                                _metadataRuleTable.Columns.Add(new DataColumn(mapping.InternalName + "Formula", typeof(double)));
                            }
                            else
                            {
                                // Every other field type is held as text.
                                _metadataRuleTable.Columns.Add(new DataColumn(mapping.InternalName + "Formula", typeof(string)));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.FileName, Strings.sectionPrepareInternalRule, ex.Message);
            }
        }

        /// <summary>
        /// Writes InternalRule text for update rules that have SubRules but no text yet, checks
        /// that the named columns exist with compatible types, and rebuilds _importConditionQuery
        /// from all rules. _doesRuleAllowToValidate ends true only if no rule failed; each failure
        /// also adds a message to _prepareInternalRuleError and the error log.
        /// </summary>
        private void PrepareInternalRuleForUserDefinedColumn()
        {
            // Both flags are declared outside the rule loop, so a value set while handling one
            // rule carries into the next rule unless that rule's branch sets it again.
            bool isFound = false;
            bool isSecondFound = true;
            StringBuilder query = new StringBuilder();
            try
            {
                // Set before the loop; if metadataRules is null, the foreach throws into the catch
                // and this stays true.
                _doesRuleAllowToValidate = true;
                foreach (UpdateRules eRules in _taskSettings.metadataRules)
                {
                    if (eRules.SubRules != null)
                    {
                        if (string.IsNullOrEmpty(eRules.InternalRule))
                        {
                            // Mappings are matched by display name. Each non-matching mapping sets
                            // isFound false, so if none matches, the check after this loop reports
                            // the rule as not found; an empty _destinationList leaves isFound
                            // unchanged.
                            foreach (ColumnMappingList.Column mapping in _destinationList)
                            {

                                if (mapping.DisplayName == eRules.SubRules.DisplayName)
                                {
                                    isFound = true;
                                    // Each success branch below ends with break, so the error
                                    // lines after this block run only when ValidateDataType
                                    // rejects the pair of types.
                                    if (ValidateDataType(mapping.Type, eRules.SubRules.Type))
                                    {
                                        MetadataSubRules subrules;
                                        subrules = eRules.SubRules;
                                        // The sub-rule's names get the "Formula" suffix to match
                                        // how the rule table names its columns.
                                        subrules.DisplayName = mapping.DisplayName + "Formula";
                                        subrules.InternalName = mapping.InternalName + "Formula";
                                        // Equality operators emit the operator with no value after
                                        // it.
                                        if (subrules.Operator == Constants.EQS || subrules.Operator == Constants.NEq)
                                        {
                                            eRules.InternalRule = eRules.InternalRule + subrules.Relation + "[" + eRules.SubRules.InternalName + "]" + " " + eRules.SubRules.Operator;
                                            break;
                                        }
                                        else if (subrules.Operator == Constants.Contains)
                                        {
                                            // The three contains variants differ only in where "%"
                                            // goes: after the value here, before it for NContains,
                                            // on both sides for ContainsData. For the value "abc"
                                            // they quote "abc%", "%abc" and "%abc%".
                                            eRules.InternalRule = eRules.InternalRule + subrules.Relation + "[" + subrules.InternalName + "]" + " " + Constants.ContainsInternal + " " + StringFormat.Quotes(subrules.Value + "%");
                                            break;
                                        }
                                        else if (subrules.Operator == Constants.NContains)
                                        {
                                            eRules.InternalRule = eRules.InternalRule + subrules.Relation + "[" + subrules.InternalName + "]" + " " + Constants.ContainsInternal + " " + StringFormat.Quotes("%" + subrules.Value);
                                            break;
                                        }
                                        else if (subrules.Operator == Constants.ContainsData)
                                        {
                                            eRules.InternalRule = eRules.InternalRule + subrules.Relation + "[" + subrules.InternalName + "]" + " " + Constants.ContainsInternal + " " + StringFormat.Quotes("%" + subrules.Value + "%");
                                            break;
                                        }
                                        else if (subrules.Operator == Constants.CBDFixed)
                                        {
                                            // Joins three alternatives with Constants.OR inside
                                            // parentheses, so the Relation prefix applies to the
                                            // whole group: the quoted value with ContainsInternal,
                                            // the same value with DateComparer, and the value
                                            // wrapped in "%".
                                            eRules.InternalRule = eRules.InternalRule + subrules.Relation + "(" + "[" + subrules.InternalName + "]" + " " + Constants.ContainsInternal + " " + StringFormat.Quotes(subrules.Value) + Constants.OR
                                                + "[" + subrules.InternalName + "]" + " " + Constants.DateComparer + " " + StringFormat.Quotes(subrules.Value) + Constants.OR
                                                + "[" + subrules.InternalName + "]" + " " + Constants.ContainsInternal + " " + StringFormat.Quotes("%" + subrules.Value + "%") + ")";
                                            break;
                                        }
                                        else
                                        {
                                            DateTime date = DateTime.MinValue;
                                            // On a date column, a value that parses as a date is
                                            // treated as a UTC date. For example,
                                            // "2020-01-02" becomes 2020-01-02T00:00:00Z. The
                                            // value is wrapped in quotes.
                                            if (mapping.Type == ExportSourceType.DateTimeField && DateTime.TryParse(subrules.Value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out date))
                                            {
                                                eRules.InternalRule = eRules.InternalRule + subrules.Relation + "[" + subrules.InternalName + "]" + " " + subrules.Operator + " " + "'" + date.ToString("s") + "Z" + "'";
                                                break;
                                            }
                                            else
                                            {
                                                // Here the sub-rule's own type is tested, not the
                                                // mapping's. Numeric values are placed unquoted
                                                // after a newline; any other value is quoted.
                                                if (subrules.Type == ExportSourceType.NumberField || subrules.Type == ExportSourceType.CurrencyField)
                                                {
                                                    eRules.InternalRule = eRules.InternalRule + subrules.Relation + "[" + subrules.InternalName + "]" + " " + subrules.Operator + System.Environment.NewLine + subrules.Value;
                                                    break;
                                                }
                                                else
                                                {
                                                    eRules.InternalRule = eRules.InternalRule + subrules.Relation + "[" + subrules.InternalName + "]" + " " + subrules.Operator + System.Environment.NewLine + StringFormat.Quotes(subrules.Value);
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                    _doesRuleAllowToValidate = false;
                                    // Messages accumulate in _prepareInternalRuleError across
                                    // rules, separated by carriage returns.
                                    _prepareInternalRuleError = _prepareInternalRuleError + "Column does not exist - destination datatype doesn't match with source - " + eRules.SubRules.DisplayName + "\r\r";
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.FileName, Strings.sectionPrepareInternalRule, "Column does not exist - destination datatype doesn't match with source - " + eRules.SubRules.DisplayName + "\r\r");
                                    break;
                                }
                                else
                                {
                                    isFound = false;
                                }
                            }
                        }
                        else
                        {
                            // A rule that already has text is checked only for the Changed
                            // operator, whose value must name a column of _metadataTable.
                            MetadataSubRules subrules;
                            subrules = eRules.SubRules;
                            if (subrules.Operator == Constants.Changed)
                            {
                                isFound = true;
                                // Starts false so that a missing _metadataTable counts as a
                                // missing column.
                                isSecondFound = Convert.ToBoolean(false);
                                if (_metadataTable != null)
                                {
                                    isSecondFound = _metadataTable.Columns.Contains(subrules.Value);
                                }
                            }
                            else
                            {
                                // Any other operator is only logged; the flags keep their previous
                                // values.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.FileName, Strings.sectionPrepareInternalRule, "Rule contains more than one Child nodes");
                            }
                        }
                        // Reported when no destination mapping has the sub-rule's display name.
                        if (!isFound)
                        {
                            _doesRuleAllowToValidate = false;
                            _prepareInternalRuleError = _prepareInternalRuleError + "Cannot perform operation on this column, Value not found: " + eRules.SubRules.DisplayName + "\r";
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.FileName, Strings.sectionPrepareInternalRule, "Cannot perform operation on this column, Value not found: " + eRules.SubRules.DisplayName);
                        }
                        // Reported when a Changed rule names a column absent from _metadataTable.
                        if (!isSecondFound)
                        {
                            _doesRuleAllowToValidate = false;
                            _prepareInternalRuleError = _prepareInternalRuleError + "Cannot perform operation on this column: " + eRules.SubRules.Value + " and does not exist\r";
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.FileName, Strings.sectionPrepareInternalRule, "Cannot perform operation on this column: " + eRules.SubRules.Value + " and does not exist");
                        }
                    }
                    // Every rule's text is appended, including rules without SubRules and rules
                    // that failed validation, and the result replaces whatever
                    // _importConditionQuery held before.
                    query.Append(eRules.InternalRule + System.Environment.NewLine);
                    _importConditionQuery = query.ToString().Trim();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.FileName, Strings.sectionPrepareInternalRule, ex.Message);
            }
        }
    }
}
