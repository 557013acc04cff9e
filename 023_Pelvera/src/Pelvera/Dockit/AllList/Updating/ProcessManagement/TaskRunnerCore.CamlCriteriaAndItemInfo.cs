/*
 * Builds CAML query filter objects from an operator name and a field's name, type and value, and
 * keeps per-item state for the task runner. The simple builder returns one Criteria. The two
 * complex builders join a new condition onto an existing Criteria or Expression with And or Or, so
 * conditions can be chained by passing each result back into the Expression overload.
 * InitializeItem and GatherDestinationListItemInformation reset and then fill instance fields that
 * describe the current item, and GetMetadataRowForFile picks a source file's metadata rows from
 * the loaded tables. Apart from InitializeItem, each method catches its own exceptions, logs them
 * and returns null or keeps default values instead of rethrowing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Resources;
using System.Security.AccessControl;
using Pelvera.DMS;
using Pelvera.DMS.AllList;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting;
using System.Web.Services;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using Lookup = Pelvera.DMS.AllList.Lookup;
using Microsoft.SharePoint.Client;
using XPathExpression = Pelvera.Dockit.AllList.Updating.Model.XPathExpression;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Joins one new condition to an existing Criteria. relation picks the join: the
        /// LM.Property1() value gives Operator.And and the LM.PropertyBs() value gives Operator.Or,
        /// both compared case-insensitively. operatorName picks the Criteria factory. For example,
        /// relation equal to LM.PropertyBs() with operatorName equal to LM.PropertyO() gives
        /// Or(exportCriteria, Gt(field)). If relation or operatorName matches none of the branches,
        /// the method returns null rather than exportCriteria, so the caller loses the earlier
        /// condition unless it checks for null.
        /// </summary>
        private Expression CreateComplexCAMLQueryString(Criteria exportCriteria, string relation, string operatorName,
            string fieldName, string fieldType, string fieldValue)

        {
            // This stays null unless a branch completes its assignment. The assignment only
            // happens after the factory call returns, so a factory that throws also leaves the
            // result null.
            Expression exportExpression = null;
            try
            {
                // Relation matching ignores case here. Operator names below use ordinal,
                // case-sensitive equality, so they must match the LM values exactly.
                if (string.Equals(relation, LM.Property1(), StringComparison.InvariantCultureIgnoreCase))
                {
                    if (string.Equals(operatorName, LM.PropertyFn()))
                    {
                        exportExpression = Operator.And(exportCriteria, Criteria.Eq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyO()))
                    {
                        exportExpression = Operator.And(exportCriteria, Criteria.Gt(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyBp()))
                    {
                        exportExpression = Operator.And(exportCriteria, Criteria.Lt(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEv()))
                    {
                        exportExpression = Operator.And(exportCriteria, Criteria.Leq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyJx()))
                    {
                        exportExpression = Operator.And(exportCriteria, Criteria.Geq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyMz()))
                    {
                        exportExpression = Operator.And(exportCriteria, Criteria.Neq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEt()))
                    {
                        exportExpression = Operator.And(exportCriteria,
                            Criteria.BeginsWith(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyB0()))
                    {
                        // IsNull and IsNotNull take only the field name, so fieldType and
                        // fieldValue are ignored for these two operators.
                        exportExpression = Operator.And(exportCriteria, Criteria.IsNull(fieldName));
                    }
                    else if (string.Equals(operatorName, LM.PropertyBz()))
                    {
                        exportExpression = Operator.And(exportCriteria, Criteria.IsNotNull(fieldName));
                    }
                    else if (string.Equals(operatorName, LM.PropertyA3()))
                    {
                        // Three separate operator names, LM.PropertyA3(), LM.PropertyML() and
                        // LM.PropertyEs(), all produce the same Contains condition. A caller
                        // cannot tell them apart from the resulting query.
                        exportExpression = Operator.And(exportCriteria,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyML()))
                    {
                        exportExpression = Operator.And(exportCriteria,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEs()))
                    {
                        exportExpression = Operator.And(exportCriteria,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                }
                else if (string.Equals(relation, LM.PropertyBs(), StringComparison.InvariantCultureIgnoreCase))
                {
                    // The Or branch repeats the And branch's operator table one for one. Any
                    // operator added to one branch must also be added to the other, or it will
                    // silently yield null for that relation.
                    if (string.Equals(operatorName, LM.PropertyFn()))
                    {
                        exportExpression = Operator.Or(exportCriteria, Criteria.Eq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyO()))
                    {
                        exportExpression = Operator.Or(exportCriteria, Criteria.Gt(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyBp()))
                    {
                        exportExpression = Operator.Or(exportCriteria, Criteria.Lt(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEv()))
                    {
                        exportExpression = Operator.Or(exportCriteria, Criteria.Leq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyJx()))
                    {
                        exportExpression = Operator.Or(exportCriteria, Criteria.Geq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyMz()))
                    {
                        exportExpression = Operator.Or(exportCriteria, Criteria.Neq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEt()))
                    {
                        exportExpression = Operator.Or(exportCriteria,
                            Criteria.BeginsWith(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyB0()))
                    {
                        exportExpression = Operator.Or(exportCriteria, Criteria.IsNull(fieldName));
                    }
                    else if (string.Equals(operatorName, LM.PropertyBz()))
                    {
                        exportExpression = Operator.Or(exportCriteria, Criteria.IsNotNull(fieldName));
                    }
                    else if (string.Equals(operatorName, LM.PropertyA3()))
                    {
                        exportExpression = Operator.Or(exportCriteria,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyML()))
                    {
                        exportExpression = Operator.Or(exportCriteria,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEs()))
                    {
                        exportExpression = Operator.Or(exportCriteria,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception message goes to the log and is not rethrown, so a failing factory
                // call shows up to the caller only as a null return.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LM.PropertyAbc(), LM.PropertyDo(), ex.Message);
            }
            return exportExpression;
        }

        /// <summary>
        /// This overload chains onto an already built Expression, so a third and later condition
        /// can be added after the Criteria overload has made the first pair. Unlike that overload,
        /// relation is compared with ordinal, case-sensitive equality here. A relation that differs
        /// only in letter case therefore matches neither branch and returns null.
        /// </summary>
        private Expression CreateComplexCAMLQueryString(Expression exportExpression, string relation,
            string operatorName,
            string fieldName, string fieldType, string fieldValue)
        {
            // A separate result variable keeps the input expression unchanged. On no match or on
            // an exception the caller receives null, not the expression it passed in.
            Expression exportExpression1 = null;
            try
            {
                if (string.Equals(relation, LM.Property1()))
                {
                    if (string.Equals(operatorName, LM.PropertyFn()))
                    {
                        exportExpression1 = Operator.And(exportExpression, Criteria.Eq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyO()))
                    {
                        exportExpression1 = Operator.And(exportExpression, Criteria.Gt(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyBp()))
                    {
                        exportExpression1 = Operator.And(exportExpression, Criteria.Lt(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEv()))
                    {
                        exportExpression1 = Operator.And(exportExpression, Criteria.Leq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyJx()))
                    {
                        exportExpression1 = Operator.And(exportExpression, Criteria.Geq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyMz()))
                    {
                        exportExpression1 = Operator.And(exportExpression, Criteria.Neq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEt()))
                    {
                        exportExpression1 = Operator.And(exportExpression,
                            Criteria.BeginsWith(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyB0()))
                    {
                        // As in the other builders, only the field name reaches IsNull, and type
                        // and value are dropped.
                        exportExpression1 = Operator.And(exportExpression, Criteria.IsNull(fieldName));
                    }
                    else if (string.Equals(operatorName, LM.PropertyBz()))
                    {
                        exportExpression1 = Operator.And(exportExpression, Criteria.IsNotNull(fieldName));
                    }
                    else if (string.Equals(operatorName, LM.PropertyA3()))
                    {
                        exportExpression1 = Operator.And(exportExpression,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyML()))
                    {
                        exportExpression1 = Operator.And(exportExpression,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEs()))
                    {
                        exportExpression1 = Operator.And(exportExpression,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                }
                else if (string.Equals(relation, LM.PropertyBs()))
                {
                    // The Or table mirrors the And table above it. The two must stay aligned with
                    // each other and with the Criteria overload.
                    if (string.Equals(operatorName, LM.PropertyFn()))
                    {
                        exportExpression1 = Operator.Or(exportExpression, Criteria.Eq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyO()))
                    {
                        exportExpression1 = Operator.Or(exportExpression, Criteria.Gt(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyBp()))
                    {
                        exportExpression1 = Operator.Or(exportExpression, Criteria.Lt(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEv()))
                    {
                        exportExpression1 = Operator.Or(exportExpression, Criteria.Leq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyJx()))
                    {
                        exportExpression1 = Operator.Or(exportExpression, Criteria.Geq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyMz()))
                    {
                        exportExpression1 = Operator.Or(exportExpression, Criteria.Neq(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEt()))
                    {
                        exportExpression1 = Operator.Or(exportExpression,
                            Criteria.BeginsWith(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyB0()))
                    {
                        exportExpression1 = Operator.Or(exportExpression, Criteria.IsNull(fieldName));
                    }
                    else if (string.Equals(operatorName, LM.PropertyBz()))
                    {
                        exportExpression1 = Operator.Or(exportExpression, Criteria.IsNotNull(fieldName));
                    }
                    else if (string.Equals(operatorName, LM.PropertyA3()))
                    {
                        exportExpression1 = Operator.Or(exportExpression,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyML()))
                    {
                        exportExpression1 = Operator.Or(exportExpression,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                    else if (string.Equals(operatorName, LM.PropertyEs()))
                    {
                        exportExpression1 = Operator.Or(exportExpression,
                            Criteria.Contains(fieldName, fieldType, fieldValue));
                    }
                }
            }
            catch (Exception ex)
            {
                // This logs the same pair of LM values as the Criteria overload, so log entries
                // from the two overloads look the same.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LM.PropertyAbc(), LM.PropertyDo(), ex.Message);
            }
            return exportExpression1;
        }

        /// <summary>
        /// Makes the first, stand-alone condition, which the complex builders can then extend. The
        /// operator table matches theirs but is checked in a different order. Since each name is
        /// tested for exact equality, the order does not change the result as long as the LM values
        /// differ from one another. An unknown operatorName returns null.
        /// </summary>
        private Criteria CreateSimpleCAMLQueryString(string operatorName, string fieldName, string fieldType, string fieldValue)
        {
            Criteria exportOperator = null;
            try
            {
                if (string.Equals(operatorName, LM.PropertyFn()))
                {
                    exportOperator = Criteria.Eq(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorName, LM.PropertyBp()))
                {
                    exportOperator = Criteria.Lt(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorName, LM.PropertyO()))
                {
                    exportOperator = Criteria.Gt(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorName, LM.PropertyMz()))
                {
                    exportOperator = Criteria.Neq(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorName, LM.PropertyEv()))
                {
                    exportOperator = Criteria.Leq(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorName, LM.PropertyJx()))
                {
                    exportOperator = Criteria.Geq(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorName, LM.PropertyEt()))
                {
                    exportOperator = Criteria.BeginsWith(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorName, LM.PropertyB0()))
                {
                    // No value is needed for a null test, so only fieldName is passed.
                    exportOperator = Criteria.IsNull(fieldName);
                }
                else if (string.Equals(operatorName, LM.PropertyBz()))
                {
                    exportOperator = Criteria.IsNotNull(fieldName);
                }
                else if (string.Equals(operatorName, LM.PropertyA3()))
                {
                    // These three operator names give the same Contains criteria, as in the
                    // complex builders.
                    exportOperator = Criteria.Contains(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorName, LM.PropertyML()))
                {
                    exportOperator = Criteria.Contains(fieldName, fieldType, fieldValue);
                }
                else if (string.Equals(operatorName, LM.PropertyEs()))
                {
                    exportOperator = Criteria.Contains(fieldName, fieldType, fieldValue);
                }
            }
            catch (Exception ex)
            {
                // This uses a different second log value (LM.PropertyDp()) from the complex
                // builders, so failures here can be told apart in the log.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LM.PropertyAbc(), LM.PropertyDp(), ex.Message);
            }
            return exportOperator;
        }

        /// <summary>
        /// Resets the per-item state before an item is processed, so flags, error texts and lists
        /// from the previous item cannot carry over. There is no try/catch, so an exception here,
        /// for example when _destinationList is null, reaches the caller.
        /// </summary>
        private void InitializeItem()
        {
            // All error and permission flags start false. Later steps must set them explicitly for
            // the current item.
            _doesRuleAllowToImport = false;
            _isMandatoryMetadataError = false;
            _isSystemUsersError = false;
            _isMetatdataEntryAvailable = false;
            _isMetadataError = false;
            _isContentTypeError = false;

            // Creator and modifier ids both start at the same LM.PropertyKo() value until real
            // users are resolved.
            _fileCreatedById = LM.PropertyKo();
            _fileModifiedById = LM.PropertyKo();
            _metadataErrorDescription = "";
            _contentTypeErrorDescription = "";
            _metadataRow = null;
            // A new list is created for each item rather than cleared, so a list handed out for an
            // earlier item keeps its own entries.
            _unresolvedTaxonomyFields = new List<SPDocumentSPField>();
            // The approval status defaults to Approved and becomes Pending only when the
            // destination list's IsChecked is true. The order of these two assignments matters:
            // the conditional one must come second.
            _contentApprovalStatus = XPlicaListManagement12.SPContentApprovalStatusType.Approved;
            if (_destinationList.IsChecked)
            {
                _contentApprovalStatus = XPlicaListManagement12.SPContentApprovalStatusType.Pending;
            }

            _contentApprovalStatusComment = "";
            _contentApprovalStatusErrorDescription = "";

            // The version action for the destination file is reset to the LM.PropertyEb() value
            // for each item.
            _actionDestinationFileVersion = LM.PropertyEb();
        }

        /// <summary>
        /// Reads file details from a destination list item into instance fields. Defaults are set
        /// first, so items not in a document list leave empty strings, size 0 and the current time.
        /// If an exception is thrown part way, fields assigned before the failure keep their new
        /// values and the rest keep the defaults.
        /// </summary>
        private void GatherDestinationListItemInformation(AllListManager.ListItem item)
        {
            _fileType = string.Empty;
            _fileSize = 0;
            // DateTime.Now is read separately for each field, so the default created and modified
            // times can differ by a tick.
            _fileTimeCreated = DateTime.Now;
            _fileTimeLastModified = DateTime.Now;
            _itemCreatedBy = string.Empty;
            _itemModifiedBy = string.Empty;
            _fileName = string.Empty;
            _fileContentTypeName = string.Empty;
            _fileApprovalStatus = string.Empty;

            try
            {
                // Only document-list items are read. For other items every field keeps the
                // defaults set above.
                if (item.IsDocumentList)
                {
                    // The size is reset to 0 again and not taken from the item.
                    _fileSize = 0;
                    _fileTimeCreated = item.CreatedDateTime;
                    _fileTimeLastModified = item.LastModifiedDateTime;
                    _fileName = item.LeafRefName;
                    // The type is the text after the last dot. For "report.v2.docx",
                    // LastIndexOf('.') is 9, so the start is 10 and the length is 14 − 10 = 4,
                    // giving "docx". A name without a dot gives start 0 and the whole name. A name
                    // ending in a dot gives an empty string. A null LeafRefName throws here, and
                    // the catch below handles it.
                    _fileType = _fileName.Substring(_fileName.LastIndexOf('.') + 1,
                        _fileName.Length - (_fileName.LastIndexOf('.') + 1));
                    _fileContentTypeName = item.ContentType;

                    // Gather Approval Status
                    _fileApprovalStatus = item.ContentApprovalStatus;
                    // User names are converted through TaskManagerBase.GetUserName. If either call
                    // throws, the catch below leaves the remaining name at its empty default.
                    _itemCreatedBy = TaskManagerBase.GetUserName(item.CreatedBy);
                    _itemModifiedBy = TaskManagerBase.GetUserName(item.ModifiedBy);
                }
            }
            catch (Exception ex)
            {
                // Failures are logged and swallowed, so the caller goes on with whatever fields
                // were filled.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LM.PropertyAc(), LM.PropertyCq(), ex.Message);
            }
        }

        /// <summary>
        /// Picks the metadata rows for one file; returns null when nothing applies. With a separate
        /// lookup file the rows are those whose path is the file's, as GetMetadataRowForFolder
        /// finds a folder's.
        /// </summary>
        private DataRow[] GetMetadataRowForFile(string absoluteSourceFilePath)
        {
            // Null here means that no metadata source applied or that the lookup failed. An empty
            // array comes only from the Select branch when no row matches.
            DataRow[] metadataRows = null;
            try
            {
                // A loaded _metadataTable takes precedence: when it is present, the task-type
                // branch below is not tried.
                if (_metadataTable != null)
                {
                    if (_taskSettings.IsBatchFileUsedAsLookupFile)
                    {
                        // When the batch file is the lookup file, the row always comes from the
                        // lookup's content table, and only its first row is used. An empty content
                        // table throws here and the catch turns it into a logged null result.
                        metadataRows = new DataRow[] { _taskSettings.Lookup.ContentTable.Rows[0] };
                    }
                    else
                    {
                        // The quoted source path is formatted into the i.pd() filter pattern and
                        // run through DataTable.Select, which returns an array, possibly empty or
                        // with several rows, in table order.
                        metadataRows = _metadataTable.Select(string.Format(i.pd(), Pelvera.Windows.Application.Text.StringFormat.Quotes(absoluteSourceFilePath)));
                    }
                }
                else if (_taskType == LM.Property3())
                {
                    // A missing or empty _fileMetadataTable leaves the result null instead of
                    // throwing. Only the first row is used, even if there are more.
                    if (_fileMetadataTable != null && _fileMetadataTable.Rows.Count > 0)
                    {
                        metadataRows = new DataRow[] { _fileMetadataTable.Rows[0] };
                    }
                }
            }
            catch (Exception ex)
            {
                // The source path is logged together with the message, so the failing file can be
                // identified.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LM.PropertyAbc(), LM.PropertyBx(),
                    ex.Message, absoluteSourceFilePath);
            }
            // Callers must handle three outcomes: null, an empty array, or one or more rows.
            return metadataRows;
        }
    }
}
