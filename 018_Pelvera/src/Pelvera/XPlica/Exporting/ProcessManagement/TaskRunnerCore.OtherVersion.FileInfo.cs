/*
 * Turns comparator strings into query criteria and expressions, and gathers file, batch-file and
 * folder details into the shared private fields of the task runner. Per-file work starts from the
 * reset defaults in ResetVariables. The ProcessFileInfo, ProcessBatchFileInfo and
 * ProcessFolderInfo methods then fill names, dates, accounts, ids and locations, and take the
 * first matching lookup row from GetLookupValues. ProcessFileMetadata builds on those fields: it
 * records whether a lookup row matched, builds the change comment, writes custom columns and
 * settles the approval status before the version comment is handled. Most methods catch every
 * exception and log it, so a failure leaves the fields at whatever values were set before it.
 */
using System;
using System.Collections.Generic;
using System.Data;

using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.SharePointManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// Taskrunner Core class.
    /// </summary>
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Private Instance Methods
            #region lookup expression
        /// <summary>
        /// Create Expression combining the given expression with a criteria
        /// </summary>
        /// <param name="op">expression operator</param>
        /// <param name="logicaloperator">operator type</param>
        /// <param name="comparator">condition or operator</param>
        /// <param name="field">column name</param>
        /// <param name="lookupType">column type</param>
        /// <param name="value">filter value</param>
        /// <returns>Expression.</returns>
        private Expression CreateExpression(Expression op, string logicaloperator, string comparator,
            string field, string lookupType, string value)
        {
            // Stays null when the logical operator is neither And nor Or, or the comparator
            // matches no branch, so callers receive null rather than an exception in those cases.
            Expression exp = null;
            try
            {
                // string.Equals compares ordinally and case-sensitively, so the operator and
                // comparator must match the StringConstants values exactly, including case.
                if (string.Equals(logicaloperator, StringConstants.And))
                {
                    if (string.Equals(comparator, StringConstants.EqualsComparator))
                    {
                        // Each And branch joins the incoming expression with one new criterion
                        // built from the same field, lookup type and value.
                        exp = Operator.And(op, Criteria.Eq(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.IsGreaterThan))
                    {
                        exp = Operator.And(op, Criteria.Gt(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.IsLessThan))
                    {
                        exp = Operator.And(op, Criteria.Lt(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.AssignmentLessThanOrEqual))
                    {
                        // The AssignmentLessThanOrEqual comparator is the one that produces a
                        // less-than-or-equal criterion.
                        exp = Operator.And(op, Criteria.Leq(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.IsGreaterThanOrEqual))
                    {
                        exp = Operator.And(op, Criteria.Geq(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.NotEqualsComparator))
                    {
                        exp = Operator.And(op, Criteria.Neq(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.BeginsWithComparator))
                    {
                        exp = Operator.And(op, Criteria.BeginsWith(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.IsNullComparator))
                    {
                        // The null tests take only the field name, so lookupType and value are
                        // ignored for these two comparators.
                        exp = Operator.And(op, Criteria.IsNull(field));
                    }
                    else if (string.Equals(comparator, StringConstants.IsNotNullComparator))
                    {
                        exp = Operator.And(op, Criteria.IsNotNull(field));
                    }
                    else if (string.Equals(comparator, StringConstants.USER))
                    {
                        // The USER, NOTES and MULTILINETEXT comparators all produce the same
                        // Contains criterion, so these three are interchangeable here.
                        exp = Operator.And(op, Criteria.Contains(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.NOTES))
                    {
                        exp = Operator.And(op, Criteria.Contains(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.MULTILINETEXT))
                    {
                        exp = Operator.And(op, Criteria.Contains(field, lookupType, value));
                    }
                }
                else if (string.Equals(logicaloperator, StringConstants.Or))
                {
                    // The Or branch mirrors the And branch comparator for comparator, differing
                    // only in joining with Operator.Or.
                    if (string.Equals(comparator, StringConstants.EqualsComparator))
                    {
                        exp = Operator.Or(op, Criteria.Eq(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.IsGreaterThan))
                    {
                        exp = Operator.Or(op, Criteria.Gt(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.IsLessThan))
                    {
                        exp = Operator.Or(op, Criteria.Lt(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.AssignmentLessThanOrEqual))
                    {
                        exp = Operator.Or(op, Criteria.Leq(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.IsGreaterThanOrEqual))
                    {
                        exp = Operator.Or(op, Criteria.Geq(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.NotEqualsComparator))
                    {
                        exp = Operator.Or(op, Criteria.Neq(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.BeginsWithComparator))
                    {
                        exp = Operator.Or(op, Criteria.BeginsWith(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.IsNullComparator))
                    {
                        // As in the And branch, null tests ignore lookupType and value.
                        exp = Operator.Or(op, Criteria.IsNull(field));
                    }
                    else if (string.Equals(comparator, StringConstants.IsNotNullComparator))
                    {
                        exp = Operator.Or(op, Criteria.IsNotNull(field));
                    }
                    else if (string.Equals(comparator, StringConstants.USER))
                    {
                        exp = Operator.Or(op, Criteria.Contains(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.NOTES))
                    {
                        exp = Operator.Or(op, Criteria.Contains(field, lookupType, value));
                    }
                    else if (string.Equals(comparator, StringConstants.MULTILINETEXT))
                    {
                        exp = Operator.Or(op, Criteria.Contains(field, lookupType, value));
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception is logged and not rethrown; since the failing assignment never
                // finishes, exp is still null when it is returned.
                RetailFoundation.ExceptionHandler.GetLogger().WriteToLog(StringConstants.ERXM0220, StringConstants.EVTRESEXM77, ex.Message);
            }
            return exp;
        }

        /// <summary>
        /// Creates object of type Criteria. Switches case based off type of
        /// comparators to define typed critieria
        /// </summary>
        /// <returns>Criteria.</returns>
        private Criteria CreateCriteria(string comparator, string field, string lookupType, string value)
        {
            // Uses the same comparator-to-criterion mapping as CreateExpression, without joining
            // to an existing expression; an unmatched comparator yields null.
            Criteria criteria = null;
            try
            {
                if (string.Equals(comparator, StringConstants.EqualsComparator))
                {
                    criteria = Criteria.Eq(field, lookupType, value);
                }
                else if (string.Equals(comparator, StringConstants.IsLessThan))
                {
                    criteria = Criteria.Lt(field, lookupType, value);
                }
                else if (string.Equals(comparator, StringConstants.IsGreaterThan))
                {
                    criteria = Criteria.Gt(field, lookupType, value);
                }
                else if (string.Equals(comparator, StringConstants.NotEqualsComparator))
                {
                    criteria = Criteria.Neq(field, lookupType, value);
                }
                else if (string.Equals(comparator, StringConstants.AssignmentLessThanOrEqual))
                {
                    criteria = Criteria.Leq(field, lookupType, value);
                }
                else if (string.Equals(comparator, StringConstants.IsGreaterThanOrEqual))
                {
                    criteria = Criteria.Geq(field, lookupType, value);
                }
                else if (string.Equals(comparator, StringConstants.BeginsWithComparator))
                {
                    criteria = Criteria.BeginsWith(field, lookupType, value);
                }
                else if (string.Equals(comparator, StringConstants.IsNullComparator))
                {
                    // Only the field name is passed, so lookupType and value have no effect for
                    // IsNull and IsNotNull.
                    criteria = Criteria.IsNull(field);
                }
                else if (string.Equals(comparator, StringConstants.IsNotNullComparator))
                {
                    criteria = Criteria.IsNotNull(field);
                }
                else if (string.Equals(comparator, StringConstants.USER))
                {
                    // USER, NOTES and MULTILINETEXT all map to Contains, matching
                    // CreateExpression.
                    criteria = Criteria.Contains(field, lookupType, value);
                }
                else if (string.Equals(comparator, StringConstants.NOTES))
                {
                    criteria = Criteria.Contains(field, lookupType, value);
                }
                else if (string.Equals(comparator, StringConstants.MULTILINETEXT))
                {
                    criteria = Criteria.Contains(field, lookupType, value);
                }
            }
            catch (Exception ex)
            {
                // Failures are logged and swallowed, and criteria stays null.
                RetailFoundation.ExceptionHandler.GetLogger().WriteToLog(StringConstants.ERXM0220, StringConstants.EVTRESEXM78, ex.Message);
            }
            return criteria;
        }

        /// <summary>
        /// Processes the dictionary containing the keyfield and actual field.
        /// </summary>
        private void ProcessDictionary(Dictionary<IFieldConnection, string> columnKey)
        {
            // The criteria and expression are passed by ref through every ProcessFilter call, so
            // each entry can build on what the earlier entries produced.
            Expression exp = null;
            Criteria criteria = null;
            try
            {
                // Entries are visited in the dictionary's enumeration order; a null dictionary
                // throws here and the exception is caught and logged below.
                foreach (KeyValuePair<IFieldConnection, string> kvp in columnKey)
                {
                    ProcessFilter(kvp.Key, kvp.Value, ref criteria, ref exp);
                }
            }
            catch (Exception ex)
            {
                RetailFoundation.ExceptionHandler.GetLogger().WriteToLog(StringConstants.ERXM0220, StringConstants.EVTRESEXM170, ex.Message);
            }
            finally
            {
                // clear dictionary
                if (columnKey != null)
                {
                    // Runs in finally, so the caller's dictionary is emptied even when processing
                    // fails; callers cannot read the entries after this call.
                    columnKey.Clear();
                }
            }
        }
            #endregion lookup expression
            #region processing

        /// <summary>
        /// Reset variable values.
        /// </summary>
        private void ResetVariables()
        {
            // Clears the per-file flags so nothing carries over from the previous file handled by
            // the same instance.
            _isVersionRetained = false;
            _isOneNoteFile = false;
            _isMetadataUpdateRequired = false;
            _isNewFile = false;
            _isSameFileExists = false;
            _isDuplicateFile = false;
            _isPublishChildFile = false;
            _isPublishLinkRefresh = false;
            _versionComment = StringConstants.DefaultVersionComment;
            _strVersionComment = StringConstants.DefaultVersionComment;
            _changeComment = string.Empty;
            _lookupTitle = string.Empty;
            _upDrListItem = null;
            // Pending is the default, and the draft check after it overrides that with Draft, so
            // the order of these two assignments matters.
            _approvalStatus = SPContentApprovalStatusType.Pending;
            if (_customFieldDefinition.IsDraftRequired())
            {
                _approvalStatus = SPContentApprovalStatusType.Draft;
            }
            _approvalComment = string.Empty;
            _approvalStatusText = string.Empty;
            // Approval text and comment are cleared here and set again later in
            // ProcessFileMetadata.
            _currentApprovalOption = StringConstants.DefaultApprovalStatus;
        }

        /// <summary>
        /// Only resets extension, size, both dates (to the current local time) and the lookup leaf
        /// value; no file is read and resultFileName is not consulted.
        /// </summary>
        private void ProcessFileInfo(string resultFileName)
        {
            _fileExtension = string.Empty;
            _fileSize = 0d;
            _dateCreated = DateTime.Now;
            _dateModified = DateTime.Now;
            _resultantLookupFileLeafValue = string.Empty;
        }

        /// <summary>
        /// The folder and list ids are cleared first, so a null connection leaves them empty while
        /// the other location fields keep their previous values.
        /// </summary>
        private void SetXPlicaFolderInfo(IFolderConnection xplicaFolderCon)
        {
            _folderId = string.Empty;
            _listId = string.Empty;
            try
            {
                if (xplicaFolderCon != null)
                {
                    _folderId = xplicaFolderCon.Id().ToString();
                    _listId = xplicaFolderCon.ListId().ToString();
                    // Container URL and relative path both take the web's relative URL here, and
                    // the item-level location fields are cleared.
                    _containerUrl = xplicaFolderCon.Web().RelativeUrl;
                    _parentTitle = xplicaFolderCon.Title();
                    _relativePath = xplicaFolderCon.Web().RelativeUrl;
                    _relativeLocation = string.Empty;
                    _itemUrl = string.Empty;
                }
            }
            catch (Exception ex)
            {
                // Logged and swallowed; any fields assigned before the failure keep their new
                // values.
                RetailFoundation.ExceptionHandler.GetLogger().WriteToLog(StringConstants.FileInfoErrorCategory, StringConstants.EVTRESEXM143, ex.Message);
            }
        }

        /// <summary>
        /// Resets every file field first so a missing file leaves empty strings, zero size and
        /// current-time dates.
        /// </summary>
        private void ProcessFileInfo(IFileConnection fileConnection)
        {
            _fileExtension = string.Empty;
            _fileSize = 0d;
            _dateCreated = DateTime.Now;
            _dateModified = DateTime.Now;
            _createdBy = string.Empty;
            _modifiedBy = string.Empty;
            _fileName = string.Empty;
            _folderId = string.Empty;
            _listId = string.Empty;
            _existingComment = string.Empty;
            _existingApprovalStatus = string.Empty;
            try
            {
                int index;
                // All values below are read only when the file exists; the lookup further down
                // runs either way.
                if (fileConnection.Exists())
                {
                    _fileSize = fileConnection.FileSize();
                    _dateCreated = fileConnection.DateCreated();
                    _dateModified = fileConnection.DateModified();
                    _fileName = fileConnection.FileName();
                    // Takes the text after the last dot; with no dot, LastIndexOf gives -1 and the
                    // whole name is kept, for example "readme" stays "readme" while "a.b.docx"
                    // gives "docx".
                    _fileExtension = _fileName.Substring(_fileName.LastIndexOf('.') + 1, _fileName.Length - (_fileName.LastIndexOf('.') + 1));
                    _existingComment = fileConnection.Comment();
                    _existingApprovalStatus = fileConnection.ApprovalStatus();
                    _parentTitle = fileConnection.Parent().Title();
                    _folderId = fileConnection.Parent().Id().ToString();
                    _listId = fileConnection.Parent().ListId().ToString();
                    // Strips the parent's full path from the front of the file's full path, for
                    // example parent "/s/Docs" and file "/s/Docs/x/y.txt" give "/x/y.txt"; a
                    // parent path longer than the file path makes Remove throw, which is caught
                    // below.
                    _relativeLocation = fileConnection.FullPath().Remove(0, fileConnection.Parent().FullPath().Length);
                    _containerUrl = fileConnection.ParentFolder().RelativeUrl;
                    // Recomputes the extension with an explicit dot check; only when a dot exists
                    // is the name without extension set, otherwise that field keeps its earlier
                    // value.
                    index = _fileName.LastIndexOf('.');
                    if (index > -1)
                    {
                        _fileExtension = _fileName.Substring(index + 1, _fileName.Length - (index + 1));
                        _fileNameWithoutExtension = _fileName.Remove(index);
                    }
                    // Keeps only the text after the first BackSlash constant, so an account of the
                    // form prefix, separator, user becomes just user; names without it are used
                    // unchanged.
                    if (fileConnection.CreatedBy().Contains(StringConstants.BackSlash))
                    {
                        _createdBy = fileConnection.CreatedBy().Substring(fileConnection.CreatedBy().IndexOf(StringConstants.BackSlash) + 1);
                    }
                    else
                    {
                        _createdBy = fileConnection.CreatedBy();
                    }
                    // The modified-by account is trimmed by the same rule as created-by.
                    if (fileConnection.ModifiedBy().Contains(StringConstants.BackSlash))
                    {
                        _modifiedBy = fileConnection.ModifiedBy().Substring(fileConnection.ModifiedBy().IndexOf(StringConstants.BackSlash) + 1);
                    }
                    else
                    {
                        _modifiedBy = fileConnection.ModifiedBy();
                    }
                }
                // The lookup is keyed by the file's full path; only the first matching row is
                // kept, and no match leaves _upDrListItem as it was.
                DataRow[] drResults = GetLookupValues(fileConnection.FullPath());
                if (drResults != null && drResults.Length != 0)
                {
                    _upDrListItem = drResults[0];
                }
            }
            catch (Exception ex)
            {
                RetailFoundation.ExceptionHandler.GetLogger().WriteToLog(StringConstants.FileInfoErrorCategory, StringConstants.EVTRESEXM131, ex.Message);
            }
        }

        /// <summary>
        /// Mirrors the file version, but folder and list ids are not reset here, so they keep
        /// earlier values when the batch file does not exist.
        /// </summary>
        private void ProcessBatchFileInfo(IBatchFileConnection batchFile)
        {
            _fileExtension = string.Empty;
            _fileSize = 0d;
            _dateCreated = DateTime.Now;
            _dateModified = DateTime.Now;
            _createdBy = string.Empty;
            _modifiedBy = string.Empty;
            _fileName = string.Empty;
            _existingComment = string.Empty;
            _existingApprovalStatus = string.Empty;
            _fileNameWithoutExtension = string.Empty;
            try
            {
                if (batchFile.Exists())
                {
                    // Batch files get a size of zero rather than a measured size.
                    _fileSize = 0d;
                    _dateCreated = batchFile.DateCreated();
                    _dateModified = batchFile.DateModified();
                    // The name comes from GetBatchFileName rather than from the connection
                    // directly.
                    _fileName = GetBatchFileName(batchFile);
                    // Same last-dot rule as for files; a name without a dot is kept whole as the
                    // extension, and the name without extension stays empty.
                    _fileExtension = _fileName.Substring(_fileName.LastIndexOf('.') + 1, _fileName.Length - (_fileName.LastIndexOf('.') + 1));
                    _existingComment = batchFile.Comment();
                    _existingApprovalStatus = batchFile.ApprovalStatus();
                    _parentTitle = batchFile.Parent().Title();
                    _folderId = batchFile.Parent().Id().ToString();
                    _listId = batchFile.Parent().ListId().ToString();
                    // Relative location is the batch file's full path with the parent's full path
                    // removed from the front.
                    _relativeLocation = batchFile.FullPath().Remove(0, batchFile.Parent().FullPath().Length);
                    _containerUrl = batchFile.ParentFolder().RelativeUrl;
                    // Accounts are trimmed to the part after the first BackSlash constant, as for
                    // files.
                    if (batchFile.CreatedBy().Contains(StringConstants.BackSlash))
                    {
                        _createdBy = batchFile.CreatedBy().Substring(batchFile.CreatedBy().IndexOf(StringConstants.BackSlash) + 1);
                    }
                    else
                    {
                        _createdBy = batchFile.CreatedBy();
                    }
                    if (batchFile.ModifiedBy().Contains(StringConstants.BackSlash))
                    {
                        _modifiedBy = batchFile.ModifiedBy().Substring(batchFile.ModifiedBy().IndexOf(StringConstants.BackSlash) + 1);
                    }
                    else
                    {
                        _modifiedBy = batchFile.ModifiedBy();
                    }
                }
                // Lookup is by the batch file's full path; the first matching row, if any, becomes
                // the current list item.
                DataRow[] drResults = GetLookupValues(batchFile.FullPath());
                if (drResults != null && drResults.Length != 0)
                {
                    _upDrListItem = drResults[0];
                }
            }
            catch (Exception ex)
            {
                RetailFoundation.ExceptionHandler.GetLogger().WriteToLog(StringConstants.FileInfoErrorCategory, StringConstants.EVTRESEXM132, ex.Message);
            }
        }

        /// <summary>
        /// Modified date starts at DateTime.MinValue while created starts at the current time, so a
        /// missing item can be told apart by its modified date.
        /// </summary>
        private void ProcessFolderInfo(IItemConnection item, bool isbatchfile)
        {
            _fileExtension = string.Empty;
            _folderDateCreated = DateTime.Now;
            _folderDateModified = DateTime.MinValue;
            _folderCreatedBy = string.Empty;
            _folderModifiedBy = string.Empty;
            _itemName = string.Empty;
            _folderComment = string.Empty;
            _folderApprovalStatus = string.Empty;
            IBatchFileConnection batchFile = null;
            try
            {
                // For batch files the details come from the parent batch file, and none of the
                // location, id or depth fields are set.
                if (isbatchfile)
                {
                    // A null parent batch file makes the Exists call throw, which the catch below
                    // logs.
                    batchFile = item.ParentBatchFile();
                    if (batchFile.Exists())
                    {
                        _folderDateCreated = batchFile.DateCreated();
                        _folderDateModified = batchFile.DateModified();
                        // These raw account values are replaced just below by the trimmed forms.
                        _folderCreatedBy = batchFile.CreatedBy();
                        _folderModifiedBy = batchFile.ModifiedBy();
                        _itemName = batchFile.Title();
                        _folderComment = batchFile.Comment();
                        _folderApprovalStatus = batchFile.ApprovalStatus();
                        if (batchFile.CreatedBy().Contains(StringConstants.BackSlash))
                        {
                            _folderCreatedBy = batchFile.CreatedBy().Substring(batchFile.CreatedBy().IndexOf(StringConstants.BackSlash) + 1);
                        }
                        else
                        {
                            _folderCreatedBy = batchFile.CreatedBy();
                        }
                        if (batchFile.ModifiedBy().Contains(StringConstants.BackSlash))
                        {
                            _folderModifiedBy = batchFile.ModifiedBy().Substring(batchFile.ModifiedBy().IndexOf(StringConstants.BackSlash) + 1);
                        }
                        else
                        {
                            _folderModifiedBy = batchFile.ModifiedBy();
                        }
                    }
                }
                else if (item.Exists())
                {
                    _folderDateCreated = item.DateCreated();
                    _folderDateModified = item.DateModified();
                    _itemName = item.FileName();
                    _folderComment = item.Comment();
                    _folderApprovalStatus = item.ApprovalStatus();
                    _itemId = item.UniqueId();
                    // The item's path relative to its parent, found by removing the parent's full
                    // path from the front; it feeds the depth calculation below.
                    _relativePath = item.FullPath().Remove(0, item.Parent().FullPath().Length);
                    _itemUrl = item.RelativeUrl;
                    _relativeLocation = item.ParentFolder().RelativeUrl;
                    // Unlike the file methods, the container URL here is the parent's Url() and
                    // the relative location is the parent folder's relative URL.
                    _containerUrl = item.Parent().Url();
                    _parentTitle = item.Parent().Title();
                    _folderId = item.Parent().Id().ToString();
                    _listId = item.Parent().ListId().ToString();
                    // Depth counts the slashes in the relative path computed above, so it must
                    // come after that assignment.
                    _folderDepth = GetFolderDepth(_relativePath);
                    // Same trimming rule for accounts as the file methods.
                    if (item.CreatedBy().Contains(StringConstants.BackSlash))
                    {
                        _folderCreatedBy = item.CreatedBy().Substring(item.CreatedBy().IndexOf(StringConstants.BackSlash) + 1);
                    }
                    else
                    {
                        _folderCreatedBy = item.CreatedBy();
                    }
                    if (item.ModifiedBy().Contains(StringConstants.BackSlash))
                    {
                        _folderModifiedBy = item.ModifiedBy().Substring(item.ModifiedBy().IndexOf(StringConstants.BackSlash) + 1);
                    }
                    else
                    {
                        _folderModifiedBy = item.ModifiedBy();
                    }
                }
            }
            catch (Exception ex)
            {
                // Logged under the same event as file info failures; fields assigned before the
                // error keep their values.
                RetailFoundation.ExceptionHandler.GetLogger().WriteToLog(StringConstants.FileInfoErrorCategory, StringConstants.EVTRESEXM131, ex.Message);
            }
        }

        /// <summary>
        /// Get the folder depth of a relative path.
        /// </summary>
        /// <param name="relativePath">relative path</param>
        /// <returns>depth.</returns>
        private int GetFolderDepth(string relativePath)
        {
            // A null path gives depth 1.
            int depth = 1;
            if (relativePath != null)
            {
                // Splitting on '/' and subtracting one counts the slashes: "/a/b" splits into
                // three parts and gives 2, "a" gives 0, and an empty string also gives 0.
                depth = relativePath.Split('/').Length - 1;
            }
            return depth;
        }

        /// <summary>
        /// Get matching rows from the lookup table.
        /// </summary>
        /// <param name="name">file name</param>
        /// <returns>rows.</returns>
        private DataRow[] GetLookupValues(string name)
        {
            // Stays null when there is no lookup table or when none of the three lookup modes
            // applies.
            DataRow[] results = null;

            try
            {
                if (_lookupDataTable != null)
                {
                    if (_fileConfiguration.IsBatchFileUsedAsLookupFile)
                    {
                        // In this mode the first row is returned whatever the name; an empty table
                        // makes the index throw, which is logged and yields null.
                        results = new DataRow[] { _lookupDataTable.Rows[0] };
                    }
                    else if (_fileConfiguration.Lookup.DoesMetadataContainForDocumentVersions)
                    {
                        // Matches on both name and version label, with each value escaped before
                        // it is placed in the filter text.
                        results = _lookupDataTable.Select(string.Format(StringConstants.LookupFilterWithVersion,
                            DataFilterHelper.EscapeValue(name), DataFilterHelper.EscapeValue(_versionLabel)));
                        // When no row matches and the parsed minor part is 0, the search is
                        // retried with the parsed major part alone, so a row stored with only a
                        // major version can still match a label whose minor part is 0.
                        if (results != null && results.Length == 0 && VersionHelper.ParseVersion(_versionLabel).Minor == 0)
                        {
                            results = _lookupDataTable.Select(string.Format(StringConstants.LookupFilterWithVersion,
                                DataFilterHelper.EscapeValue(name), DataFilterHelper.EscapeValue(VersionHelper.ParseVersion(_versionLabel).Major)));
                        }
                    }
                    else if (_useLookupFile)
                    {
                        // DataTable.Select returns an empty array rather than null when nothing
                        // matches, so Length is checked directly.
                        results = _lookupDataTable.Select(string.Format(StringConstants.LookupFilter, DataFilterHelper.EscapeValue(name)));
                        if (results.Length == 0)
                        {
                            // Second attempt uses the original file name, in case the name passed
                            // in differs from it.
                            results = _lookupDataTable.Select(string.Format(StringConstants.LookupFilter, DataFilterHelper.EscapeValue(_originalFileName)));
                            if (results.Length == 0)
                            {
                                // Final attempt uses the export root's full path; if that also
                                // fails, an empty array is returned.
                                results = _lookupDataTable.Select(string.Format(StringConstants.LookupFilter, DataFilterHelper.EscapeValue(_exportRoot.FullPath())));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Logs the failing name along with the message, and results stays null.
                RetailFoundation.ILoggerPro logger = RetailFoundation.ExceptionHandler.GetLogger();
                logger.WriteToLog(StringConstants.ERXM0220, StringConstants.EVTRESEXM129, ex.Message, name);
            }
            return results;
        }

        /// <summary>
        /// Process the metadata, comments and approval status of a file.
        /// </summary>
        /// <param name="fileConnection">file</param>
        /// <param name="fileName">file name</param>
        private void ProcessFileMetadata(IFileConnection fileConnection, string fileName)
        {
            // This lookup uses the fileName argument, not the connection's full path as the file
            // info methods do.
            DataRow[] drLookupValues = GetLookupValues(fileName);
            // Files from the configuration file are never prepared for overwrite here.
            if (fileConnection.Exists() && !_isFromConfigurationFile)
            {
                // Either the existing-file option or the checked-out-user action set to Overwrite
                // is enough to prepare the file.
                if (_fileConfiguration.FileOptions.Option == Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.Overwrite ||
                    _fileConfiguration.FileOptions.UserCheckedOutAction == Pelvera.XPlica.Exporting.Model.FileOptions.CheckedOutUserOptions.Overwrite)
                {
                    fileConnection.PrepareForOverwrite();
                }
            }
            // A match marks the file as already present and makes the matched row the current list
            // item.
            if (drLookupValues != null && drLookupValues.Length != 0)
            {
                _isSameFileExists = true;
                _upDrListItem = drLookupValues[0];
            }
            else if (_lookupDataTable != null)
            {
                _isSameFileExists = false;
                if (_useLookupFile || _fileConfiguration.Lookup.DoesMetadataContainForDocumentVersions)
                {
                    _isDuplicateFile = true;
                }
            }
            // Properties are updated before any comment is built.
            UpdateFileProperties(fileConnection);
            if (_isSameFileExists && _upDrListItem != null)
            {
                // The concatenation step returns a change comment and sets the metadata-update
                // flag through its out parameter; a non-empty comment marks the file as a
                // duplicate.
                _changeComment = ProcessConcatFile(fileConnection, _upDrListItem, out _isMetadataUpdateRequired);
                _isDuplicateFile = _isDuplicateFile || _changeComment != string.Empty;
            }
            // The rename comment is combined with any earlier change comment, and the rename step
            // may also set the metadata-update flag through its ref parameter.
            _changeComment = CombineComments(_changeComment, GetRenameComment(fileConnection, ref _isMetadataUpdateRequired));
            _isDuplicateFile = _isDuplicateFile || _changeComment != string.Empty;
            UpdateCustomColumns(fileConnection);
            UpdateVersionProperties(fileConnection);
            UpdateHistoryProperties(fileConnection);
            _approvalStatusText = string.Empty;
            // An approval status found in history takes priority; the configured options below are
            // used only when history gives an empty string.
            _approvalStatusText = GetApprovalStatusFromHistory(true);
            if (_approvalStatusText == string.Empty)
            {
                switch (_fileConfiguration.Metadata.FileContentApprovalStatus)
                {
                    // None resets the status to Pending and clears text and comment.
                    case Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.None:
                        _approvalStatusText = string.Empty;
                        _approvalStatus = SPContentApprovalStatusType.Pending;
                        _approvalComment = string.Empty;
                        break;
                    // Uses the approval status read from the file in ProcessFileInfo and the
                    // existing approval comment field.
                    case Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.SharePointColumn:
                        _approvalStatusText = GetApprovalStatus(_existingApprovalStatus, false);
                        _approvalComment = _existingApprovalComment;
                        break;
                    case Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions.MetadataFileColumn:
                        // Without a lookup row nothing is set, leaving the text empty and the
                        // status and comment unchanged.
                        if (drLookupValues == null || drLookupValues.Length == 0)
                        {
                            break;
                        }
                        // Reads status and comment from the first lookup row, using the column
                        // names held in the metadata configuration.
                        _approvalStatusText = GetApprovalStatus(drLookupValues[0][_fileConfiguration.Metadata.FileContentApprovalStatusColumnName].ToString(), false);
                        _approvalComment = drLookupValues[0][_fileConfiguration.Metadata.FileContentApprovalStatusComment].ToString();
                        break;
                    default:
                        _approvalStatusText = string.Empty;
                        // Any other option value is cast straight to the SharePoint status type,
                        // so this relies on the two enums sharing numeric values, and the
                        // configured comment text is used.
                        _approvalStatus = (SPContentApprovalStatusType)_fileConfiguration.Metadata.FileContentApprovalStatus;
                        _approvalComment = _fileConfiguration.Metadata.FileContentApprovalStatusComment;
                        break;
                }
            }
            // Called last, after the approval fields above are settled.
            ProcessVersionComment();
        }

        private void AddCommentsForCustomColumns()
        {
            // A separator is appended to a non-empty comment that does not already end with
            // Semicolon, even if no field qualifies below.
            if (_changeComment != string.Empty && !_changeComment.EndsWith(StringConstants.Semicolon))
            {
                _changeComment += StringConstants.CommentSeparator;
            }
            if (_customColumns != null)
            {
                try
                {
                    foreach (IFieldConnection field in _customFieldDefinition.AllUserDefinedFields())
                    {
                        // A field qualifies only if it should update its SharePoint column, its id
                        // is among the custom column names, its value is empty, and it is not
                        // already in the export settings' fields.
                        if (field != null && field.ShouldUpdateSPColumnForXPlicaColumn() &&
                          _customColumns.ColumnName.Contains(field.ColumnDefinitionId()) &&
                          field.ColumnValue() == string.Empty && !_exportSettings.AllFields.ContainsValue(field))
                        {
                            // Any qualifying field marks the metadata as needing an update.
                            _isMetadataUpdateRequired = true;
                            // Separates this entry from text already in the comment when that text
                            // does not end with Semicolon.
                            if (_changeComment != string.Empty && !_changeComment.EndsWith(StringConstants.Semicolon))
                            {
                                _changeComment += StringConstants.Semicolon;
                            }

                            // Each entry is the column prefix, the field's display name, and the
                            // no-value message, appended in that order.
                            _changeComment = string.Concat(_changeComment, StringConstants.ColumnCommentPrefix, field.CustomDisplayName(), StringConstants.SPColumnForCustomXPColumnNoValueInMetadataTable);
                            _isDuplicateFile = _isDuplicateFile || _changeComment != string.Empty;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // A failure stops the loop; entries already appended stay in the comment.
                    RetailFoundation.ILoggerPro logger = RetailFoundation.ExceptionHandler.GetLogger();
                    logger.WriteToLog(StringConstants.CustomColumnErrorCategory, StringConstants.EVTRESEXM175, StringConstants.CustomColumnsComment, ex.Message);
                }
            }
        }

        /// <summary>
        /// Write the user defined column values to the file.
        /// </summary>
        /// <param name="fileConnection">file</param>
        private void UpdateCustomColumns(IFileConnection fileConnection)
        {
            // Skipped entirely when the option is ExportAllUserDefined.
            if (_fileConfiguration.Metadata.ExportSharePointColumns != Pelvera.XPlica.Exporting.Model.ExportSharePointColumnsOptions.ExportAllUserDefined)
            {
                bool fileExists = true;
                try
                {
                    // Existence is checked once before the loop, so every field in one call is
                    // either updated or added, never a mix.
                    fileExists = fileConnection.Exists();
                    string displayValue, propertyValue;
                    foreach (IFieldConnection field in _customFieldDefinition.AllUserDefinedFields())
                    {
                        // Fields already present in the export settings' fields are skipped here.
                        if (field != null && field.ShouldUpdateSPColumnForXPlicaColumn() && !_exportSettings.AllFields.ContainsValue(field))
                        {
                            displayValue = string.Empty;
                            propertyValue = string.Empty;
                            // The value is processed from an empty input, and only the resulting
                            // property value is written; the display value is not used.
                            field.ProcessValue(string.Empty, ref displayValue, ref propertyValue);
                            if (fileExists)
                            {
                                // Existing files get their property updated; otherwise the
                                // property is added.
                                fileConnection.UpdateProperty(field.ColumnDefinitionId(), propertyValue);
                            }
                            else
                            {
                                fileConnection.AddProperty(field.ColumnDefinitionId(), propertyValue);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    RetailFoundation.ILoggerPro logger = RetailFoundation.ExceptionHandler.GetLogger();
                    // An exception ends the loop, so later fields are not written; the file's full
                    // path is logged with the message.
                    logger.WriteToLog(StringConstants.CustomColumnErrorCategory, StringConstants.EVTRESEXM176, StringConstants.CustomColumnsUpdate, fileConnection.FullPath(), ex.Message);
                }
            }
        }
            #endregion processing
        #endregion Private Instance Methods
    }
}
