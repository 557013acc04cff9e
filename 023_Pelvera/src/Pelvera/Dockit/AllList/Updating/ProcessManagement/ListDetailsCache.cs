/*
 * Builds and holds, for one update task, the mapping between incoming DataColumns and the fields
 * of a destination SharePoint list, plus side tables derived from that mapping. The constructor
 * fills everything in a fixed order: it gathers taxonomy hidden-note fields, appends extra
 * columns, sets aside metadata-driven columns, finds the content-type fields, and then matches the
 * remaining columns to destination fields by name. Matching a column records the field under its
 * name, marks it SelectedForImport, adds the column to the file and folder metadata lists, and
 * registers choice values and caching fields. Most steps log their own exceptions and carry on, so
 * the tables can be partial instead of failing. Dispose releases both lists and unmounts the
 * cached lookup and reference fields.
 */
using System;
using System.Data;
using System.Linq;
using System.Collections.Generic;
using System.Collections.Specialized;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Helper;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
   internal partial class ListDetailsCache : IDisposable
   {
      

      /// <summary>
      /// Task configuration read by the constructor helpers. TaskType decides whether columns are
      /// filtered against the configured file and folder metadata lists, and Metadata supplies the
      /// option and column-name pairs that take columns out of field matching.
      /// </summary>
      private TaskSettings _taskSettings;
      /// <summary>
      /// Matched columns that pass IsApplicableForItemUpdate, kept unique by trimmed ColumnName;
      /// exposed as FileMetadataAssociatedFields and set to null by Dispose.
      /// </summary>
      private List<DataColumn> _fileMetadataColumns;
      /// <summary>
      /// Matched columns that pass IsApplicableForFolderUpdate, kept unique by trimmed ColumnName;
      /// exposed as FolderMetadataAssociatedFields and set to null by Dispose.
      /// </summary>
      private List<DataColumn> _folderMetadataColumns;
      /// <summary>
      /// Created empty by the constructor, exposed through UsedContentTypes and set to null by
      /// Dispose.
      /// </summary>
      private Dictionary<string, ContentTypeSource> _usedContentTypes;
      /// <summary>
      /// Holds columns that name a configured metadata column, the action or attachment column, or
      /// either approval log column. AssociateExternalSourceFields skips them, so they never get a
      /// destination field. Membership is by reference, so only the same DataColumn instance
      /// counts.
      /// </summary>
      private List<DataColumn> _externalSourceAssociatedColumns;
      /// <summary>
      /// Snapshot of _taskSettings.Metadata, taken by GatherFieldsToBeSkipped before it checks the
      /// options.
      /// </summary>
      private Pelvera.DocKIT.AllList.Updating.Model.MetadataSettings _metadata;
      /// <summary>
      /// Handed back unchanged through VerifySystemDateUpdate; the constructor always overwrites
      /// the initializer with its argument, even when that argument is null.
      /// </summary>
      private string _verifySystemDateUpdate = "";
       private string _verifySystemUserUpdate = "";

       /// <summary>
       /// The columns list is changed in place: a new DataColumn is appended for every name in
       /// SpecificValueColumns and FunctionValueColumns, so the caller's list grows. Example: 3
       /// incoming columns, 1 specific name and 2 function names leave the caller with 6 columns,
       /// and all of them go through the metadata filter and field matching. The helpers swallow
       /// and log their own failures. Only exceptions raised directly in this body, such as a null
       /// SpecificValueColumns, reach the catch here.
       /// </summary>
       public ListDetailsCache(Pelvera.SharePoint.Remoting.List destinationList, TaskSettings taskSettings, List<DataColumn> columns, List<string> SpecificValueColumns, List<string> FunctionValueColumns, string verifySystemDateUpdate, string verifySystemUserUpdate)
       {
           try
           {
               // _destinationList must be set first, because PrepareTaxonomyHiddenNoteFields and
               // every later step enumerate its Fields.
               _destinationList = destinationList;
               _taskSettings = taskSettings;
               _verifySystemDateUpdate = verifySystemDateUpdate;
               _verifySystemUserUpdate = verifySystemUserUpdate;
               // All lookup tables are created before any helper runs, because the constructor
               // helpers add to them without null checks.
               _destinationListUpdateFields = new Dictionary<string, Pelvera.SharePoint.Remoting.Field>();
               _destinationListChoiceUpdateFields = new Dictionary<Pelvera.SharePoint.Remoting.Field, StringCollection>();
               _externalSourceAssociatedFields = new Dictionary<DataColumn, Pelvera.SharePoint.Remoting.Field>();

               _fileMetadataColumns = new List<DataColumn>();
               _folderMetadataColumns = new List<DataColumn>();
               _usedContentTypes = new Dictionary<string, ContentTypeSource>();
               _externalSourceAssociatedColumns = new List<DataColumn>();

               _localLookupCachingFields = new List<Pelvera.SharePoint.Remoting.Field>();
               _localreferenceCachingFields = new List<Pelvera.SharePoint.Remoting.Field>();
               _taxonomyHiddenNoteFields = new List<SharePoint.Remoting.Field>();
               // Runs before column matching; the list it builds depends only on the destination
               // list, not on the columns.
               PrepareTaxonomyHiddenNoteFields();

               foreach (var item in SpecificValueColumns)
               {
                   // Each name becomes a DataColumn whose DataType defaults to string, so it is
                   // matched to destination fields like any incoming column.
                   DataColumn column = new DataColumn(item);
                   columns.Add(column);
               }

               foreach (var item in FunctionValueColumns)
               {
                   DataColumn column = new DataColumn(item);
                   columns.Add(column);
               }

               // Order matters: the set-aside columns must be known before
               // AssociateExternalSourceFields runs, since it skips every column already in
               // _externalSourceAssociatedColumns.
               PrepareExternalSourceAssociatedColumns(columns);
               AssociateDestinationListContentTypeFields();
               AssociateExternalSourceFields(columns);
           }
           catch (Exception errors)
           {
               // Logs and rethrows with the original stack, so a failure here produces no instance
               // and the caller sees the first exception.
               ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_CreatingListCacheMessage, errors.Message);
               throw;
           }
       }

      
      /// <summary>
      /// Finds the content type and content type ID fields by name, ignoring case. SingleOrDefault
      /// returns null when no field matches and throws when more than one does. If the first lookup
      /// throws, the second one is never attempted. The catch only logs the error.
      /// </summary>
      private void AssociateDestinationListContentTypeFields()
      {
         try
         {
             _contentTypeField = _destinationList.Fields.SingleOrDefault((field => string.Compare(field.Name, Constants.CONSTANT_ContentTypeFieldInternalName, true) == 0)) ;
             _contentTypeIDField = _destinationList.Fields.SingleOrDefault(field => string.Compare(field.Name, Constants.CONSTANT_ContentTypeIdFieldInteralName, true) == 0);
         }
         catch (Exception ex)
         {
             // After a logged failure, ContentTypeField and ContentTypeIDField keep whatever they
             // held before the call.
             ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_RetrivingContentTypeFieldMessage, ex.Message);
         }
      }

      /// <summary>
      /// Rebuilds the skipped-field set from the current metadata options. Options that take a date
      /// or user from a column, set a specified content type, write an approval status or comment
      /// to a column, or enable a reference column each add a field. The field added is every
      /// destination field whose name equals the configured name, ignoring case. Two options that
      /// name the same column add that field twice; IsFieldToBeSkipped still answers the same. An
      /// exception stops the remaining checks but keeps the fields already added.
      /// </summary>
      private void GatherFieldsToBeSkipped()
      {
         // Cleared first, so repeated calls reflect only the current options instead of piling up.
         _skippedFields.Clear();
         // Read again on every call, so changed options on the same TaskSettings object take
         // effect.
         _metadata = _taskSettings.Metadata;
         try
         {
            if (_metadata.FileCreatedDateOptions == MetadataSystemDateUpdateOptions.UpdateUsingColumn)
            {
               #region skip created date.

               // The loop does not stop at the first match, so every field with the configured
               // name is added, not only the first.
               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FileCreatedDate, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion
            }
            if (_metadata.FileModifiedDateOptions == MetadataSystemDateUpdateOptions.UpdateUsingColumn)
            {
               #region skip modified date.

               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FileModifiedDate, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion

            }

            if (_metadata.FolderCreatedDateOptions == MetadataSystemDateUpdateOptions.UpdateUsingColumn)
            {
               #region skip folder created date.

               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FolderCreatedDate, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion

            }
            if (_metadata.FolderModifiedDateOptions == MetadataSystemDateUpdateOptions.UpdateUsingColumn)
            {
               #region skip folder modified date

               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FolderModifiedDate, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion
            }
            if (_metadata.FolderCreatedByOptions == MetadataSystemUserUpdateOptions.UpdateSystemUserUsingColumnValue)
            {
               #region skip folder create by.

               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FolderCreatedBy, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion

            }
            if (_metadata.FolderModifiedByOptions == MetadataSystemUserUpdateOptions.UpdateSystemUserUsingColumnValue)
            {
               #region skip folder modified by
               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FolderModifiedBy, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion
            }
            if (_metadata.FileCreatedByOptions == MetadataSystemUserUpdateOptions.UpdateSystemUserUsingColumnValue)
            {
               #region skip file created by

               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FileCreatedBy, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion
            }
            if (_metadata.FileModifiedByOptions == MetadataSystemUserUpdateOptions.UpdateSystemUserUsingColumnValue)
            {

               #region skip file modified by
               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FileModifiedBy, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion
            }

            if (_metadata.FileContentTypeOption == MetadataContentTypeOptions.UpdateToTheSpecified)
            {
               #region skip file content type

               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FileContentType, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion

            }
            if (_metadata.FolderContentTypeOption == MetadataContentTypeOptions.UpdateToTheSpecified)
            {
               #region skip folder content type
               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FolderContentType, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion
            }

            if (_metadata.FileContentApprovalStatus == MetadataContentApprovalStatusOptions.WriteStatusToTheColumn)
            {
               #region file content approval status
               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FileContentApprovalStatusColumnName, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion

            }
            if (_metadata.FileApproverCommentsOption == MetadataApproverCommentOptions.WriteCommentToTheColumn)
            {
               #region file approver comments
               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FileContentApprovalStatusComment, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion

            }

            if (_metadata.FolderContentApprovalStatus == MetadataContentApprovalStatusOptions.WriteStatusToTheColumn)
            {
               #region Folder content approval status
               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FolderContentApprovalStatusColumnName, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion

            }
            if (_metadata.FolderApproverCommentsOption == MetadataApproverCommentOptions.WriteCommentToTheColumn)
            {
               #region Folder content approver comments
               foreach (Pelvera.SharePoint.Remoting.Field columns in _destinationList.Fields)
               {
                  if ((string.Compare(columns.Name, _metadata.FolderContentApprovalStatusComment, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                  {
                     _skippedFields.Add(columns);
                  }
               }
               #endregion
            }

            // Unlike the other options, a null or empty ReferenceColumn is excluded explicitly
            // before the comparison.
            if (_metadata.ReferenceOption && !string.IsNullOrEmpty(_metadata.ReferenceColumn))
            {
               foreach (var item in _destinationList.Fields)
               {
                   if (string.Compare(item.Name, _metadata.ReferenceColumn, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                   {
                       _skippedFields.Add(item);
                   }
               }
            }

         }
         catch (Exception ex)
         {
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_GatheringFieldsToBeSkippedMessage, ex.Message);
         }
      }
      /// <summary>
      /// Checks whether the specified field is to be skipped from its updation.
      /// </summary>
      public bool IsFieldToBeSkipped(Pelvera.SharePoint.Remoting.Field field)
      {
          // A null field is reported as skipped, and nothing is logged for it.
          if (field == null) 
              return true;
          // While the skipped set is null, every non-null field is reported as not skipped.
          // Membership uses the list's Contains, so it follows the field's Equals.
          if (_skippedFields != null && _skippedFields.Contains(field)) 
          {
              // Logs on every positive check, not once per field.
              ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_FieldSkippedFromUpdationPrompt, field.Name);
              return true;
          }
          return false;
      }

      /// <summary>
      /// Matches each incoming column to at most one destination field. Every column not set aside
      /// is first added with a null value, so an unmatched column stays in
      /// ExternalSourceAssociatedFields as a key mapped to null. A field matches when its trimmed
      /// name equals the trimmed column name ignoring case, or when its name with
      /// CONSTANT_UnderScore replaced by CONSTANT_Space does. The first matching field in list
      /// order wins. If the same DataColumn comes twice, Dictionary.Add throws; the outer catch
      /// logs it and moves to the next column.
      /// </summary>
      private void AssociateExternalSourceFields(List<DataColumn> columns)
      {
          if (columns != null)
          {
              foreach (DataColumn column in columns)
              {
                  try
                  {
                      // Reference comparison: only the exact DataColumn instances recorded by
                      // PrepareExternalSourceAssociatedColumns are skipped.
                      if (_externalSourceAssociatedColumns.Contains(column)) continue;
                      _externalSourceAssociatedFields.Add(column, null);
                      // Search the Item collection for the column based on
                      // the ColumnName and ColumnInternalName in appropriate places.
                      foreach (Pelvera.SharePoint.Remoting.Field columnItem in _destinationList.Fields)
                      {
                          try
                          {
                              // Only the first comparison trims the field name. In the replaced
                              // form, the field name is compared untrimmed against the trimmed
                              // column name.
                              if (string.Compare(columnItem.Name.Trim(), column.ColumnName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 ||
                                 string.Compare(columnItem.Name.Replace(Constants.CONSTANT_UnderScore, Constants.CONSTANT_Space), column.ColumnName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                              {
                                  // The indexer overwrites, so two columns that match the same
                                  // field leave one AllFields entry keyed by the field name, while
                                  // both columns map to that field in
                                  // _externalSourceAssociatedFields.
                                  _destinationListUpdateFields[columnItem.Name] = columnItem;
                                  _externalSourceAssociatedFields[column] = columnItem;
                                  // The flag is set on the field object itself, so anything else
                                  // holding the same destination list field sees it.
                                  columnItem.SelectedForImport = true;

                                  // Note: We are persisting the columns here alone to prevent the mixing of undesired ones especially system 
                                  // metadata columns in the created date, modified date etc.
                                  if (IsApplicableForFolderUpdate(column) && !DoesFolderMetadataContainsColumn(column))
                                  {
                                      // Added only if IsApplicableForFolderUpdate allows it and no
                                      // column with the same trimmed name is listed yet, which
                                      // keeps the folder list unique by name.
                                      _folderMetadataColumns.Add(column);
                                  }
                                  // Same rule for file updates; one column can land in both lists
                                  // when both checks pass.
                                  if (IsApplicableForItemUpdate(column) && !DoesFileMetadataContainsColumn(column))
                                  {
                                      _fileMetadataColumns.Add(column);
                                  }

                                  // Choice values and caching registration run only for matched
                                  // fields, so unmatched columns add nothing to ChoiceFields or
                                  // LocalCachingFields.
                                  AssociateDestinationListChoiceFields(columnItem);
                                  AssociateDestinationListCachingFields(columnItem);
                                  // Ends the field scan, so a later field with an equivalent name
                                  // is never considered for this column.
                                  break;
                              }
                          }
                          catch (Exception ex)
                          {
                              // A failure on one field logs the column name and moves on to the
                              // next field, so one bad field does not stop the search.
                              ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_DestinationListAssociatingFieldsMessage, new object[] { column.ColumnName, ex.Message });
                          }
                      }
                  }

                  catch (Exception ex)
                  {
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_DestinationListAssociatingFieldsMessage, ex.Message);
                  }
              }
          }
      }

      /// <summary>
      /// Trimmed, ordinal, case-sensitive comparison: " Title " matches "Title", but "title" does
      /// not.
      /// </summary>
      private bool DoesFolderMetadataContainsColumn(DataColumn item)
      {
          bool found = false;
          foreach (DataColumn cName in _folderMetadataColumns)
          {
              if (cName.ColumnName.Trim() == item.ColumnName.Trim())
              {
                  found = true;
                  break;
              }
          }
          return found;
      }
      /// <summary>
      /// Same comparison as DoesFolderMetadataContainsColumn, made against _fileMetadataColumns.
      /// </summary>
      private bool DoesFileMetadataContainsColumn(DataColumn item)
      {
          bool found = false;
          foreach (DataColumn cName in _fileMetadataColumns)
          {
              if (cName.ColumnName.Trim() == item.ColumnName.Trim())
              {
                  found = true;
                  break;
              }
          }
          return found;
      }
      /// <summary>
      /// Only external data source tasks are filtered. For them, a column counts only if its
      /// trimmed name equals, case-sensitively, a ColumnName in FileMetadataColumns, and an empty
      /// configured list admits no column. Every other TaskType admits every column.
      /// </summary>
      private bool IsApplicableForItemUpdate(DataColumn column)
      {
          if (_taskSettings.TaskType == Constants.CONSTANT_TaskTypeExternalDataSource)
          {
              foreach (FileMetadata metadata in _taskSettings.FileMetadataColumns)
              {
                  if (column.ColumnName.Trim() == metadata.ColumnName.Trim()) return true;
              }
              return false;
          }
          return true;
      }

      /// <summary>
      /// Folder counterpart of IsApplicableForItemUpdate, checked against FolderMetadataColumns
      /// with the same trimmed, case-sensitive rule.
      /// </summary>
      private bool IsApplicableForFolderUpdate(DataColumn column)
      {
          if (_taskSettings.TaskType == Constants.CONSTANT_TaskTypeExternalDataSource)
          {
              foreach (FolderMetadata metadata in _taskSettings.FolderMetadataColumns)
              {
                  if (column.ColumnName.Trim() == metadata.ColumnName.Trim()) return true;
              }
              return false;
          }
          return true;
      }
      /// <summary>
      /// Sets aside columns that carry metadata values rather than field data. A column is taken
      /// when its name equals, ignoring case, the column of an enabled file or folder option:
      /// created or modified date or user, content type, approval status, or approver comment. The
      /// action and attachment columns and both approval log columns are also taken, with no option
      /// checked. The else-if chain adds a column once even if several options name it. Exceptions
      /// are caught per column, so a null Metadata is logged once for each column and nothing is
      /// set aside.
      /// </summary>
      private void PrepareExternalSourceAssociatedColumns(List<DataColumn> columns)
      {
          if (columns != null)
          {
              foreach (DataColumn column in columns)
              {
                  try
                  {
                      // Null entries are skipped without logging.
                      if (column != null)
                      {
                          string columnname = column.ColumnName;

                          // The option is checked first, so a column that shares its name with a
                          // disabled option's column is not set aside by that branch.
                          if (_taskSettings.Metadata.FileCreatedDateOptions == MetadataSystemDateUpdateOptions.UpdateUsingColumn &&
                             string.Equals(_taskSettings.Metadata.FileCreatedDate, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FileModifiedDateOptions == MetadataSystemDateUpdateOptions.UpdateUsingColumn &&
                                   string.Equals(_taskSettings.Metadata.FileModifiedDate, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FileCreatedByOptions == MetadataSystemUserUpdateOptions.UpdateSystemUserUsingColumnValue &&
                                   string.Equals(_taskSettings.Metadata.FileCreatedBy, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FileModifiedByOptions == MetadataSystemUserUpdateOptions.UpdateSystemUserUsingColumnValue &&
                                   string.Equals(_taskSettings.Metadata.FileModifiedBy, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FileContentTypeOption == MetadataContentTypeOptions.UpdateToTheSpecified &&
                                   string.Equals(_taskSettings.Metadata.FileContentType, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FileContentApprovalStatus == MetadataContentApprovalStatusOptions.WriteStatusToTheColumn &&
                                   string.Equals(_taskSettings.Metadata.FileContentApprovalStatusColumnName, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FileApproverCommentsOption == MetadataApproverCommentOptions.WriteCommentToTheColumn &&
                                   string.Equals(_taskSettings.Metadata.FileContentApprovalStatusComment, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FolderCreatedDateOptions == MetadataSystemDateUpdateOptions.UpdateUsingColumn &&
                            string.Equals(_taskSettings.Metadata.FolderCreatedDate, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FolderModifiedDateOptions == MetadataSystemDateUpdateOptions.UpdateUsingColumn &&
                                   string.Equals(_taskSettings.Metadata.FolderModifiedDate, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FolderCreatedByOptions == MetadataSystemUserUpdateOptions.UpdateSystemUserUsingColumnValue &&
                                   string.Equals(_taskSettings.Metadata.FolderCreatedBy, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FolderModifiedByOptions == MetadataSystemUserUpdateOptions.UpdateSystemUserUsingColumnValue &&
                                   string.Equals(_taskSettings.Metadata.FolderModifiedBy, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FolderContentTypeOption == MetadataContentTypeOptions.UpdateToTheSpecified &&
                                   string.Equals(_taskSettings.Metadata.FolderContentType, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FolderContentApprovalStatus == MetadataContentApprovalStatusOptions.WriteStatusToTheColumn &&
                                   string.Equals(_taskSettings.Metadata.FolderContentApprovalStatusColumnName, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                          else if (_taskSettings.Metadata.FolderApproverCommentsOption == MetadataApproverCommentOptions.WriteCommentToTheColumn &&
                                   string.Equals(_taskSettings.Metadata.FolderContentApprovalStatusComment, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }

                          else if (string.Equals(_taskSettings.Metadata.ActionColumn, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }

                          else if (string.Equals(_taskSettings.Metadata.AttachmentColumn, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }

                          else if (string.Equals(Constants.CONSTANT_FolderContentApprovalLogColumnName, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }

                          else if (string.Equals(Constants.CONSTANT_FileContentApprovalLogColumnName, columnname, System.StringComparison.InvariantCultureIgnoreCase))
                          {
                              _externalSourceAssociatedColumns.Add(column);
                          }
                      }
                  }
                  catch (Exception ex)
                  {
                      // The failing column is simply not set aside, and
                      // AssociateExternalSourceFields will still try to match it to a field.
                      ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_DestinationListMetadataInitializeMessage, ex.Message);
                  }
              }
          }
      }
      /// <summary>
      /// Records a choice or multichoice field's choices once per field. The choices are copied
      /// into a new StringCollection, so later changes to field.Choices do not show up in
      /// ChoiceFields. A second call for the same field only logs that the field is already
      /// defined; other field types are ignored without a log entry.
      /// </summary>
      private void AssociateDestinationListChoiceFields(Pelvera.SharePoint.Remoting.Field field)
      {
          try
          {
              // The key lookup uses the field's equality, so a field matched by two columns
              // arrives here twice and the second call takes the else branch.
              if (!_destinationListChoiceUpdateFields.ContainsKey(field))
              {
                  string type = field.TypeAsString;
                  if (type == Constants.CONSTANT_ChoiceFieldTypeAsString ||
                     type == Constants.CONSTANT_MultiChoiceFieldTypeAsString)
                  {
                      string[] choices = new string[field.Choices.Count];
                      field.Choices.CopyTo(choices, 0);
                      StringCollection choiceValues = new StringCollection();
                      choiceValues.AddRange(choices);
                      _destinationListChoiceUpdateFields.Add(field, choiceValues);
                      choices = null;
                  }
              }
              else
              {
                  ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_ChoiceFieldDefinedMessage, field.Name + Constants.CONSTANT_FirstRowAlreadyDefined);
              }
          }
          catch (Exception ex)
          {
              ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_ChoiceFieldDefinedMessage, ex.Message);
          }
      }
      
      /// <summary>
      /// Adds the field to _localLookupCachingFields, at most once, when its IsCachingRequired
      /// returns true; Dispose later unmounts every field listed here. If IsCachingRequired throws,
      /// the error is logged and the field is left out.
      /// </summary>
      private void AssociateDestinationListCachingFields(Pelvera.SharePoint.Remoting.Field field)
      {
          try
          {
              if (field.IsCachingRequired() && !_localLookupCachingFields.Contains(field))
              {
                  _localLookupCachingFields.Add(field);
              }
          }
          catch (Exception ex)
          {
              ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_AssociatingCachingFieldsErrorMessage, ex.Message);
          }
      }

      /// <summary>
      /// Builds TaxHTFields in three steps. First it collects fields whose TypeAsString is the
      /// taxonomy type, then it adds every list field whose TaxonomyField equals one of those
      /// fields' Guid. Finally it adds the fields named CONSTANT_TaxonomyCatchAllInternalName and
      /// CONSTANT_TaxonomyFieldPropertyName when they exist. The pairing pass compares every
      /// taxonomy field with every list field: 4 taxonomy fields and 200 fields give 800
      /// comparisons. An exception stops the remaining steps and keeps what was already added.
      /// </summary>
      private void PrepareTaxonomyHiddenNoteFields()
      {
          List<Pelvera.SharePoint.Remoting.Field> taxonomyFields = new List<SharePoint.Remoting.Field>();
          try
          {
              foreach (SharePoint.Remoting.Field field in _destinationList.Fields)
              {
                  if (field.TypeAsString == Constants.CONSTANT_TaxonomyFieldTypeAsString)
                  {
                      taxonomyFields.Add(field);
                  }
              }
              // Every list field whose TaxonomyField equals a taxonomy field's Guid is appended
              // once, as the hidden note field of that taxonomy field.
              foreach (SharePoint.Remoting.Field taxonomyField in taxonomyFields)
              {
                  foreach (SharePoint.Remoting.Field field in _destinationList.Fields)
                  {
                      if (taxonomyField.Guid == field.TaxonomyField && !_taxonomyHiddenNoteFields.Contains(field))
                      {
                          _taxonomyHiddenNoteFields.Add(field);
                      }
                  }
              }
              // These two lookups use exact, case-sensitive names, unlike the case-insensitive
              // matching elsewhere, and add without the Contains check used in the pairing pass.
              SharePoint.Remoting.Field idField = _destinationList.Fields.FirstOrDefault(f => f.Name == Constants.CONSTANT_TaxonomyCatchAllInternalName);
              if (idField != null)
              {
                  _taxonomyHiddenNoteFields.Add(idField);
              }
              SharePoint.Remoting.Field taxHTField = _destinationList.Fields.FirstOrDefault(f => f.Name == Constants.CONSTANT_TaxonomyFieldPropertyName);
              if (taxHTField != null)
              {
                  _taxonomyHiddenNoteFields.Add(taxHTField);
              }
          }
          catch (Exception ex)
          {
              ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, "Assembly Taxonomy hidden note fields", ex.Message);
          }
          finally
          {
              taxonomyFields.Clear();
              taxonomyFields = null;
          }
      }

      #region Public Properties

      /// <summary>
      /// Returns the list reference held by the cache; Dispose disposes it and this then returns
      /// null.
      /// </summary>
      public Pelvera.SharePoint.Remoting.List SourceList
      {
          get { return _sourceList; }
      }

      /// <summary>
      /// The list passed to the constructor. Dispose disposes it and resets the field, so this
      /// returns null afterwards.
      /// </summary>
      public Pelvera.SharePoint.Remoting.List DestinationList
      {
          get { return _destinationList; }
      }

      /// <summary>
      /// Set by AssociateDestinationListContentTypeFields; null when no field has the content type
      /// name, and null after Dispose.
      /// </summary>
      public SharePoint.Remoting.Field ContentTypeField
      {
          get { return _contentTypeField; }
      }

      public SharePoint.Remoting.Field ContentTypeIDField
      {
          get { return _contentTypeIDField; }
      }

      /// <summary>
      /// The live dictionary, not a copy. Every column that was not set aside is a key, with a null
      /// value when it matched no destination field.
      /// </summary>
      public Dictionary<DataColumn, Pelvera.SharePoint.Remoting.Field> ExternalSourceAssociatedFields
      {
          get
          {
              return _externalSourceAssociatedFields;
          }
      }
      /// <summary>
      /// Live list of matched columns allowed for file updates; null after Dispose.
      /// </summary>
      public List<DataColumn> FileMetadataAssociatedFields
      {
          get
          {
              return _fileMetadataColumns;
          }
      }

      /// <summary>
      /// Live list of matched columns allowed for folder updates; null after Dispose.
      /// </summary>
      public List<DataColumn> FolderMetadataAssociatedFields
      {
          get
          {
              return _folderMetadataColumns;
          }
      }

      /// <summary>
      /// Still returns its list after Dispose, since Dispose does not reset this field.
      /// </summary>
      public List<DataColumn> ExternalSourceAssociatedColumns
      {
          get
          {
              return _externalSourceAssociatedColumns;
          }
      }

      /// <summary>
      /// Live dictionary; null after Dispose.
      /// </summary>
      public Dictionary<string, ContentTypeSource> UsedContentTypes
      {
          get
          {
              return _usedContentTypes;
          }
      }

      /// <summary>
      /// Maps each matched choice or multichoice field to its copied choices; null after Dispose.
      /// </summary>
      public Dictionary<SharePoint.Remoting.Field, StringCollection> ChoiceFields
      {
          get { return _destinationListChoiceUpdateFields; }
      }

      /// <summary>
      /// Keyed by destination field Name and holding only the fields matched to a column; null
      /// after Dispose.
      /// </summary>
      public Dictionary<string, SharePoint.Remoting.Field> AllFields
      {
          get { return _destinationListUpdateFields; }
      }

      /// <summary>
      /// Fields registered by AssociateDestinationListCachingFields; null after Dispose, because
      /// UnmountLocalCaching clears and drops the list.
      /// </summary>
      public List<SharePoint.Remoting.Field> LocalCachingFields
      {
          get { return _localLookupCachingFields; }
      }

      /// <summary>
      /// Returns the constructor argument unchanged, also after Dispose.
      /// </summary>
      public string VerifySystemDateUpdate
      {
          get { return _verifySystemDateUpdate; }
      }

      public string VerifySystemUserUpdate
      {
          get { return _verifySystemUserUpdate; }
      }
      /// <summary>
      /// Appends the field with no duplicate check, so Dispose unmounts it once for every call made
      /// here. After Dispose the list is null, and the field is not recorded and nothing is logged.
      /// </summary>
      internal void AddReferenceFieldIntoCache(SharePoint.Remoting.Field referenceField)
      {
          try
          {
              if (_localreferenceCachingFields != null)
              {
                  _localreferenceCachingFields.Add(referenceField);
              }
          }
          catch (Exception ex)
          {
              ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, "Associating reference cache fields", ex.Message);
          }
      }

      /// <summary>
      /// The taxonomy-related fields from PrepareTaxonomyHiddenNoteFields; Dispose does not reset
      /// this list.
      /// </summary>
      public List<SharePoint.Remoting.Field> TaxHTFields
      {
          get
          {
              return _taxonomyHiddenNoteFields;
          }
      }
      #endregion

      #region IDisposable Members

      /// <summary>
      /// Dispose the lists created to load fields from the source and the destination.
      /// </summary>
      public void Dispose()
      {
          // Each list is disposed only when non-null and is then set to null, so a second Dispose
          // call skips both.
          if (_sourceList != null)
          {
              _sourceList.Dispose();
              _sourceList = null;
          }
          if (_destinationList != null)
          {
              _destinationList.Dispose();
              _destinationList = null;
          }
          // The lookup tables are dropped, not cleared, so their getters return null afterwards;
          // _externalSourceAssociatedColumns and _taxonomyHiddenNoteFields are left as they are.
          _destinationListUpdateFields = null;
          _destinationListChoiceUpdateFields = null;
          _externalSourceAssociatedFields = null;
          _fileMetadataColumns = null;
          _folderMetadataColumns = null;
          _usedContentTypes = null;
          // Caching fields are unmounted after both lists have been disposed.
          UnmountLocalCaching();
          _contentTypeField = null;
          _contentTypeIDField = null;
      }
      /// <summary>
      /// Drops the unnecessary data in the local cache.
      /// </summary>
      private void UnmountLocalCaching()
      {
          // Unmounts the lookup caching fields, then the reference caching fields, each list in
          // its own try so a failure in the first does not stop the second. Each field also has
          // its own try, so a failing ForceCacheUnmounting is logged with the field name and the
          // loop goes on. The finally blocks clear and null both lists, so a second call does
          // nothing.
          if (_localLookupCachingFields != null)
          {
              try
              {
                  foreach (SharePoint.Remoting.Field field in _localLookupCachingFields)
                  {
                      // Declared outside the inner try so the failure log can still name the
                      // field; it stays empty if reading Name itself threw.
                      string fieldName = string.Empty;
                      try
                      {
                          fieldName = field.Name;
                          ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_RemovingCachingContents, new object[] { fieldName, Constants.CONSTANT_StartedMessirpt });
                          // Start and completion entries bracket the call, so a field with a start
                          // entry but no completion entry is the one whose unmounting failed.
                          field.ForceCacheUnmounting();
                          ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_RemovingCachingContents, new object[] { fieldName, Constants.CONSTANT_CompletedMessiFirpt });
                      }
                      catch (Exception ex)
                      {
                          ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_RemovingCachingContents, new object[] { Constants.CONSTANT_RemovingCachingFailedMessage, fieldName, ex.Message });
                      }
                  }
              }
              catch (Exception ex)
              {
                  // Reached only by failures outside the per-field try, such as the enumeration
                  // itself failing.
                  ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_RemovingCachingContents, ex.Message);
              }
              finally
              {
                  // Runs even after a logged failure, so the list is always released and later
                  // calls skip this block.
                  _localLookupCachingFields.Clear();
                  _localLookupCachingFields = null;
              }
          }



          // Same pattern for the fields added through AddReferenceFieldIntoCache, logged under the
          // reference messages.
          if (_localreferenceCachingFields != null)
          {
              try
              {
                  foreach (SharePoint.Remoting.Field field in _localreferenceCachingFields)
                  {
                      string fieldName = string.Empty;
                      try
                      {
                          fieldName = field.Name;
                          ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_RemovingReferenceContents, new object[] { fieldName, Constants.CONSTANT_StartedMessirpt });
                          field.ForceCacheUnmounting();
                          ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_RemovingReferenceContents, new object[] { fieldName, Constants.CONSTANT_CompletedMessiFirpt });
                      }
                      catch (Exception ex)
                      {
                          ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_RemovingReferenceContents, new object[] { Constants.CONSTANT_RemovingReferenceFailedMessage, fieldName, ex.Message });
                      }
                  }
              }
              catch (Exception ex)
              {
                  ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.CONSTANT_ListLoggingCategory, Constants.CONSTANT_RemovingReferenceContents, ex.Message);
              }
              finally
              {
                  _localreferenceCachingFields.Clear();
                  _localreferenceCachingFields = null;
              }
          }

      }

      #endregion

   }

}
