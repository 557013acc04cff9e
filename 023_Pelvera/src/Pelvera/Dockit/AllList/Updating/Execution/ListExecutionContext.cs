/*
 * Builds and holds, for one updating profile, the mapping between source data columns and the
 * fields of a destination remote list, and on Dispose releases the list objects and processes the
 * fields it recorded. The constructor fixes the order of work: it gathers lookup-related fields
 * from the list, appends lookup and managed-property columns to the caller's column list, marks
 * read-only columns, resolves the two path fields, and finally matches the remaining columns to
 * list fields by display name. Matched columns are sorted into dependent and independent lists
 * according to the task type, choice fields get a copy of their allowed values, and lookup fields
 * are recorded in a list that Dispose walks later. The maps and lists are exposed through
 * properties that return the instance's own collections, so callers share this state until Dispose
 * sets the fields to null.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint;
using Pelvera.DocKIT.AllList.Updating.Model;
using Pelvera.DocKIT.Controls;
using Pelvera.DocKIT.AllList.Updating.ProcessManagement;

namespace Pelvera.DocKIT.AllList.Updating.Execution
{
    /// <summary>
    /// Represents the exection context for an ealist updating profile to handle import/update operation.
    /// </summary>
    partial class ListExecutionContext : IDisposable
    {
        /// <summary>
        /// Task settings for updating profile.
        /// </summary>
        private TaskSettings taskSettings;

        /// <summary>
        /// List of dependent data columns.
        /// </summary>
        private List<DataColumn> dependentColumns;

        /// <summary>
        /// List of independent data columns.
        /// </summary>
        private List<DataColumn> independentColumns;

        /// <summary>
        /// Map of content type sources.
        /// </summary>
        private Dictionary<string, ContentTypeSource> contentTypeSources;

        /// <summary>
        /// List of readonly data columns.
        /// </summary>
        private List<DataColumn> readOnlyColumns;

        /// <summary>
        /// Metadata context for filtering metadata based on metadata options.
        /// </summary>
        private MetadataSettings metadataSettings;

        /// <summary>
        /// Bucket name taken from the constructor argument; it starts as an empty string and then
        /// holds whatever was passed, null included.
        /// </summary>
        private string bucketName;

        /// <summary>
        /// Search query filter taken from the constructor argument, set the same way as bucketName.
        /// </summary>
        private string searchQueryFilter;

        /// <summary>
        /// Initializes a new instance of the EaListExecutionContext class with EaListDestination and task settings.
        /// </summary>
        /// <param name="eaListDestination">An EaListDestination object containing the mapping information about data source and data destination.</param>
        /// <param name="settings">Task settings for updating profile.</param>
        /// <param name="columns">List of data columns from the data source.</param>
        /// <param name="lookupColumns">List of lookup columns to be fetched from EaList.</param>
        /// <param name="managedProperties">List of managed property columns to be fetched from EaList.</param>
        /// <param name="bucket">Name of the bucket</param>
        /// <param name="queryFilter">Search query filter configured for updating profile.</param>
        public ListExecutionContext(RemoteSiteModel.SiteList eaListDestination, TaskSettings settings, List<DataColumn> columns, List<string> lookupColumns, List<string> managedProperties, string bucket, string queryFilter)
        {
            // Both strings are set empty first and then overwritten by the arguments, so a null
            // argument still leaves the matching property null.
            bucketName = "";
            searchQueryFilter = "";
            // Any exception escaping the steps below is logged and rethrown, so a failed
            // construction yields no instance; the helper methods log and swallow their own
            // errors, so mainly bad arguments reach this catch, for example a null lookupColumns
            // or managedProperties list making its foreach throw.
            try
            {
                // qw holds the destination list; every later search for list fields goes through
                // qw.GetListFields().
                qw = eaListDestination;
                taskSettings = settings;
                bucketName = bucket;
                searchQueryFilter = queryFilter;
                // All maps and lists are created before any population method runs, because those
                // methods add to them without checking for null.
                qy = new Dictionary<string, RemoteSiteModel.RemoteListField>();
                qz = new Dictionary<RemoteSiteModel.RemoteListField, System.Collections.Specialized.StringCollection>();
                ra = new Dictionary<DataColumn, RemoteSiteModel.RemoteListField>();
                dependentColumns = new List<DataColumn>();
                independentColumns = new List<DataColumn>();
                contentTypeSources = new Dictionary<string, ContentTypeSource>();
                readOnlyColumns = new List<DataColumn>();
                rf = new List<RemoteSiteModel.RemoteListField>();
                kiedX = new List<RemoteSiteModel.RemoteListField> ();
                rg = new List<RemoteSiteModel.RemoteListField>();
                // Lookup fields are gathered from the list alone, before the caller's columns are
                // changed.
                PopulateLookupFields();

                DataColumn dataColumn;
                // Each lookup column name becomes a new untyped DataColumn appended to the
                // caller's own list, so that list grows in place; with three source columns and
                // two lookup names it ends with five entries.
                foreach (var lookupColumnName in lookupColumns)
                {
                    dataColumn = new DataColumn(lookupColumnName);
                    columns.Add(dataColumn);
                }

                DataColumn managedPropertyColumn;
                // Managed properties are appended after the lookup columns, so they too pass
                // through the read-only and matching steps below.
                foreach (var managedProperty in managedProperties)
                {
                    managedPropertyColumn = new DataColumn(managedProperty);
                    columns.Add(managedPropertyColumn);
                }

                // Read-only detection has to run before PopulateColumns, which skips every column
                // already in readOnlyColumns; swapping the two calls would map read-only columns
                // to list fields.
                PopulateReadOnlyColumns(columns);
                // Path fields are resolved from the list by internal name or title and do not
                // depend on the columns.
                LoadPathFields();
                PopulateColumns(columns);
            }
            catch (Exception ex)
            {
                // The error is logged with the exception message, and the bare throw then rethrows
                // the same exception with its original stack trace.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.λ(), ex.Message);
                throw;
            }
        }

        /// <summary>
        /// Gets source and destination file path.
        /// </summary>
        private void LoadPathFields()
        {
            // Both lookups share one try block, so if the first throws the second is skipped; the
            // error is only logged and construction carries on.
            try
            {
                // rh is exposed as SubsitePathField, and sdTYiZ, set on the next line, as
                // FilePathField.
                rh = qw.GetListFields().GetByInternalNameOrTitle(a.y.Ї());
                sdTYiZ = qw.GetListFields().GetByInternalNameOrTitle(a.y.Ј());
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.Љ(), ex.Message);
            }
        }

        /// <summary>
        /// Gets list of system metadata based on updating options.
        /// </summary>
        private void LoadSystemMetadataFields()
        {
            // Clearing first makes each call rebuild the list from the current settings instead of
            // appending to an earlier run.
            systemMetadataFields.Clear();
            // metadataSettings is cached here from taskSettings.Metadata and used by all checks
            // below.
            metadataSettings = taskSettings.Metadata;
            // Each block follows one pattern: when its option selects a column, every list field
            // whose display name equals the configured name, ignoring case with the invariant
            // culture, is added; a field that matches several settings is added once per match.
            try
            {
                if (metadataSettings.FileCreatedDateOptions == SystemDateUpdateOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        // Display names are not trimmed here, unlike in PopulateColumns: a setting
                        // of "created on" matches "Created On" but not "Created On " with a
                        // trailing space.
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FileCreatedDate, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FileModifiedDateOptions == SystemDateUpdateOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FileModifiedDate, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FolderCreatedDateOptions == SystemDateUpdateOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FolderCreatedDate, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FolderModifiedDateOptions == SystemDateUpdateOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FolderModifiedDate, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FolderCreatedByOptions == SystemUserUpdateOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FolderCreatedBy, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FolderModifiedByOptions == SystemUserUpdateOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FolderModifiedBy, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FileCreatedByOptions == SystemUserUpdateOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FileCreatedBy, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FileModifiedByOptions == SystemUserUpdateOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FileModifiedBy, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                // For content types the trigger is ContentTypeOptions.All rather than
                // SelectedColumn.
                if (metadataSettings.FileContentTypeOption == ContentTypeOptions.All)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FileContentType, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FolderContentTypeOption == ContentTypeOptions.All)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FolderContentType, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FileContentApprovalStatus == ContentApprovalStatusOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FileContentApprovalStatusColumnName, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FileApproverCommentsOption == ApproverCommentOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FileContentApprovalStatusComment, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FolderContentApprovalStatus == ContentApprovalStatusOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FolderContentApprovalStatusColumnName, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                if (metadataSettings.FolderApproverCommentsOption == ApproverCommentOptions.SelectedColumn)
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.FolderContentApprovalStatusComment, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
                // The reference column needs both the flag and a non-empty name; an empty or null
                // name skips the scan.
                if (metadataSettings.ReferenceOption && !string.IsNullOrEmpty(metadataSettings.ReferenceColumn))
                {
                    foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                    {
                        if (string.Compare(eaListField.GetDisplayName(), metadataSettings.ReferenceColumn, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(eaListField);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception stops the remaining checks, and fields added before it stay in the
                // list.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.І(), ex.Message);
            }
        }

        /// <summary>
        /// Checks whether EaListField is a system metadata or not.
        /// </summary>
        /// <param name="field">Name of the EaListField object</param>
        /// <returns>True if EaListField is found within the option-based system metadata list or is null. False otherwise.</returns>
        public bool IsSystemMetadata(RemoteSiteModel.RemoteListField field)
        {
            // A null field yields true, not false.
            if (field != null)
            {
                // If systemMetadataFields has not been created the answer is false; Contains
                // matches the same field object or one equal to it by its Equals.
                if (systemMetadataFields != null && systemMetadataFields.Contains(field))
                {
                    // Each positive result writes a log entry with the field's display name.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.Ѕ(), field.GetDisplayName());
                    return true;
                }

                return false;
            }

            return true;
        }

        /// <summary>
        /// Populates data columns as per their dependenceness or usage in script with respect to duplication mode.
        /// </summary>
        /// <param name="columns">List of DataColumn objects containing the column name and Type information.</param>
        private void PopulateColumns(List<DataColumn> columns)
        {
            // A null list leaves ColumnFieldMap, FieldMap and both metadata lists empty.
            if (columns != null)
            {
                foreach (var col in columns)
                {
                    try
                    {
                        // Read-only columns get no entry in ra at all, so they are missing from
                        // ColumnFieldMap rather than mapped to null.
                        if (readOnlyColumns.Contains(col))
                            continue;

                        // The column is mapped to null first, so a column with no matching field
                        // stays in ColumnFieldMap with a null value; Dictionary.Add throws if the
                        // same DataColumn instance comes twice, and the outer catch logs and skips
                        // the repeat.
                        ra.Add(col, null);
                        // Fields are scanned in list order and the first match wins, because of
                        // the break below.
                        foreach (RemoteSiteModel.RemoteListField eaListField in qw.GetListFields())
                        {
                            try
                            {
                                // A match is either the trimmed display name equal to the trimmed
                                // column name ignoring case, or the display name with a.y.Ё()
                                // replaced by a.y.Ђ() equal to the trimmed column name; for
                                // example column " Due Date " against field "due date" compares
                                // "Due Date" with "due date" and matches.
                                if (string.Compare(eaListField.GetDisplayName().Trim(), col.ColumnName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0 || string.Compare(eaListField.GetDisplayName().Replace(a.y.Ё(), a.y.Ђ()), col.ColumnName.Trim(), true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                                {
                                    // FieldMap is keyed by the untrimmed display name, so columns
                                    // that resolve to the same field write to the same entry.
                                    qy[eaListField.GetDisplayName()] = eaListField;
                                    ra[col] = eaListField;
                                    // The name checks keep each column name at most once per list
                                    // even when several DataColumn objects share it; one column
                                    // can land in both lists.
                                    if (IsFolderMetadataColumn(col) && !IsIndependentColumnAdded(col))
                                    {
                                        independentColumns.Add(col);
                                    }
                                    if (IsFileMetadataColumn(col) && !IsDependentColumnAdded(col))
                                    {
                                        dependentColumns.Add(col);
                                    }

                                    // Choice values and lookup dependencies are recorded only for
                                    // fields that matched a column.
                                    AddChoiceValues(eaListField);
                                    AddLookupDependency(eaListField);
                                    break;
                                }
                            }
                            catch (Exception ex)
                            {
                                // A failure on one field is logged and the scan moves on, so a
                                // later field can still match this column.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.Ѓ(), a.y.Є(), ex.Message);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.Ѓ(), ex.Message);
                    }
                }
            }
        }

        /// <summary>
        /// Checks whether the column is already in the independent columns.
        /// </summary>
        /// <param name="column">DataColumn object containing column name and Type information</param>
        /// <returns>True if data column is an independent type.</returns>
        private bool IsIndependentColumnAdded(DataColumn column)
        {
            // Names are compared trimmed and case-sensitive, so "Title" and "title " count as
            // different; the scan is linear over the list.
            bool found = false;
            foreach (var col in independentColumns)
            {
                if (col.ColumnName.Trim() == column.ColumnName.Trim())
                {
                    found = true;
                    break;
                }
            }
            return found;
        }

        /// <summary>
        /// Checks whether the column is already in the dependent columns.
        /// </summary>
        /// <param name="column">DataColumn object containing column name and Type information</param>
        /// <returns>True if data column is a dependent type.</returns>
        private bool IsDependentColumnAdded(DataColumn column)
        {
            // Same trimmed, case-sensitive linear check as IsIndependentColumnAdded, against the
            // dependent list.
            bool found = false;
            foreach (var col in dependentColumns)
            {
                if (col.ColumnName.Trim() == column.ColumnName.Trim())
                {
                    found = true;
                    break;
                }
            }
            return found;
        }

        /// <summary>
        /// Checks whether the column is a file metadata column.
        /// </summary>
        /// <param name="column">DataColumn object containing column name and Type information</param>
        /// <returns>True if data column is a dependent type.</returns>
        private bool IsFileMetadataColumn(DataColumn column)
        {
            // Only for the task type equal to a.y.ώ() is the answer limited to names listed in
            // FileMetadataColumns; for any other task type every column counts as file metadata.
            // The match is trimmed and case-sensitive, unlike field matching, so "Author" against
            // " author" gives false.
            if (taskSettings.GetTaskType() == a.y.ώ())
            {
                foreach (FileMetadata item in taskSettings.FileMetadataColumns)
                {
                    if (column.ColumnName.Trim() == item.ColumnName.Trim())
                    {
                        return true;
                    }
                }
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Checks whether the column is a folder metadata column.
        /// </summary>
        /// <param name="column">DataColumn object containing column name and Type information</param>
        /// <returns>True if data column is an independent type.</returns>
        private bool IsFolderMetadataColumn(DataColumn column)
        {
            // Mirrors IsFileMetadataColumn with FolderMetadataColumns, so for any other task type
            // a matched column goes into both the dependent and the independent list.
            if (taskSettings.GetTaskType() == a.y.ώ())
            {
                foreach (FolderMetadata item in taskSettings.FolderMetadataColumns)
                {
                    if (column.ColumnName.Trim() == item.ColumnName.Trim())
                    {
                        return true;
                    }
                }
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Fetch the data column's which represents readonly property.
        /// </summary>
        /// <param name="columns">List of DataColumn objects containing the column name and Type information.</param>
        private void PopulateReadOnlyColumns(List<DataColumn> columns)
        {
            // A null list adds nothing to readOnlyColumns.
            if (columns != null)
            {
                string columnName;
                foreach (var column in columns)
                {
                    try
                    {
                        // Null entries are skipped instead of failing the loop.
                        if (column != null)
                        {
                            columnName = column.ColumnName;
                            // The else-if chain adds a column at most once even when its name fits
                            // several settings; each system setting counts only while its option
                            // selects a column, or is All for content types, and names compare
                            // ignoring case with the invariant culture.
                            if (taskSettings.Metadata.FileCreatedDateOptions == SystemDateUpdateOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FileCreatedDate, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FileModifiedDateOptions == SystemDateUpdateOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FileModifiedDate, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FileCreatedByOptions == SystemUserUpdateOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FileCreatedBy, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FileModifiedByOptions == SystemUserUpdateOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FileModifiedBy, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FileContentTypeOption == ContentTypeOptions.All && string.Equals(taskSettings.Metadata.FileContentType, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FileContentApprovalStatus == ContentApprovalStatusOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FileContentApprovalStatusColumnName, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FileApproverCommentsOption == ApproverCommentOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FileContentApprovalStatusComment, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FolderCreatedDateOptions == SystemDateUpdateOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FolderCreatedDate, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FolderModifiedDateOptions == SystemDateUpdateOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FolderModifiedDate, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FolderCreatedByOptions == SystemUserUpdateOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FolderCreatedBy, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FolderModifiedByOptions == SystemUserUpdateOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FolderModifiedBy, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FolderContentTypeOption == ContentTypeOptions.All && string.Equals(taskSettings.Metadata.FolderContentType, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FolderContentApprovalStatus == ContentApprovalStatusOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FolderContentApprovalStatusColumnName, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (taskSettings.Metadata.FolderApproverCommentsOption == ApproverCommentOptions.SelectedColumn && string.Equals(taskSettings.Metadata.FolderContentApprovalStatusComment, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (string.Equals(taskSettings.Metadata.ActionColumn, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (string.Equals(taskSettings.Metadata.AttachmentColumn, columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (string.Equals(a.y.ϋ(), columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                            else if (string.Equals(a.y.ό(), columnName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readOnlyColumns.Add(column);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure on one column is logged and the loop continues with the next.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.ύ(), ex.Message);
                    }
                }
            }
        }

        /// <summary>
        /// Prepares map between field and valid values if the field is of type EaListFieldChoice
        /// </summary>
        /// <param name="field">EaListField object</param>
        private void AddChoiceValues(RemoteSiteModel.RemoteListField field)
        {
            try
            {
                // A field is captured only once; a later call for the same field only logs its
                // display name, which happens when two columns resolve to the same field in
                // PopulateColumns.
                if (!qz.ContainsKey(field))
                {
                    var fieldType = field.GetFieldTypeName();
                    // Only the two type names a.y.χ() and a.y.ψ() qualify; fields of any other
                    // type get no entry in ChoiceValues.
                    if (fieldType != null && (fieldType == a.y.χ() || fieldType == a.y.ψ()))
                    {
                        // The choices are copied through a string array into a new
                        // StringCollection, so the stored values are a separate copy of what
                        // GetChoices returned at this point.
                        var items = new string[field.GetChoices().Count];
                        field.GetChoices().CopyTo(items, 0);
                        var stringCollection = new System.Collections.Specialized.StringCollection();
                        stringCollection.AddRange(items);
                        qz.Add(field, stringCollection);
                        items = null;
                    }
                }
                else
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.ω(), string.Concat(field.GetDisplayName(), a.y.ϊ()));
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.ω(), ex.Message);
            }

        }

        /// <summary>
        /// Populate any lookup dependency for Task reporting and handeling.
        /// </summary>
        /// <param name="field">EaListField of the dependent column.</param>
        private void AddLookupDependency(RemoteSiteModel.RemoteListField field)
        {
            try
            {
                // Only fields reporting IsLookup are kept, once each; this list, exposed as
                // LookupDependencies, is walked by RemoveUploadedFiles during Dispose.
                if (field.IsLookup() && !rf.Contains(field))
                {
                    rf.Add(field);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.φ(), ex.Message);
            }
        }

        /// <summary>
        /// To handle lookups while importing data
        /// </summary>
        private void PopulateLookupFields()
        {
            // Temporary holder for fields whose type name equals a.y.ς().
            List<RemoteSiteModel.RemoteListField> list = new List<RemoteSiteModel.RemoteListField>();
            try
            {
                foreach (RemoteSiteModel.RemoteListField item in qw.GetListFields())
                {
                    if (item.GetFieldTypeName() == a.y.ς())
                    {
                        list.Add(item);
                    }
                }
                // For each held field, every list field whose GetFieldRef equals its internal name
                // adds it to rg again, so a field referenced by two fields appears twice and one
                // referenced by none is not added.
                foreach (RemoteSiteModel.RemoteListField item in list)
                {
                    foreach (RemoteSiteModel.RemoteListField item2 in qw.GetListFields())
                    {
                        if (item.GetInternalName() == item2.GetFieldRef())
                        {
                            rg.Add(item);
                        }
                    }
                }
                // Two more fields, found by internal name or title, are appended when present; a
                // missing one is skipped.
                RemoteSiteModel.RemoteListField fileLeafRef = qw.GetListFields().GetByInternalNameOrTitle(a.y.σ());
                if (fileLeafRef != null)
                {
                    rg.Add(fileLeafRef);
                }

                RemoteSiteModel.RemoteListField fileRef = qw.GetListFields().GetByInternalNameOrTitle(a.y.τ());
                if (fileRef != null)
                {
                    rg.Add(fileRef);
                }
            }
            catch (Exception ex)
            {
                // On error rg keeps whatever was added before the failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.υ(), ex.Message);
            }
            finally
            {
                // The temporary list is emptied whether or not the scan succeeded.
                list.Clear();
                list = null;
            }
        }

        /// <summary>
        /// Gets the EaListRESTApis object.
        /// </summary>
        public RemoteSiteModel.SiteList RestApis
        {
            get
            {
                // Returns currentList, the same object Dispose disposes and sets to null.
                return currentList;
            }

        }

        /// <summary>
        /// Gets the EaListDestination object.
        /// </summary>
        public RemoteSiteModel.SiteList Destination
        {
            get
            {
                // Returns qw, the destination passed to the constructor, or null after Dispose.
                return qw;
            }
        }

        /// <summary>
        /// Gets the EaListField object which represents the subsite path.
        /// </summary>
        public RemoteSiteModel.RemoteListField SubsitePathField
        {
            // Null if LoadPathFields could not resolve the field.
            get { return rh; }
        }

        /// <summary>
        /// Gets the EaListField object represents the FilePath.
        /// </summary>
        public RemoteSiteModel.RemoteListField FilePathField
        {
            get { return sdTYiZ; }
        }

        /// <summary>
        /// Gets the Map between data columns and EaListField object.
        /// </summary>
        public Dictionary<DataColumn, RemoteSiteModel.RemoteListField> ColumnFieldMap
        {
            // Columns without a matching field map to null here, and read-only columns are absent.
            get { return ra; }
        }

        /// <summary>
        /// Gets the list of dependent data columns.
        /// </summary>
        public List<DataColumn> DependentColumns
        {
            // The returned list is the instance's own, so adding to it changes what this context
            // holds; it is null after Dispose.
            get { return dependentColumns; }
        }

        /// <summary>
        /// Gets the list of independent data columns.
        /// </summary>
        public List<DataColumn> IndependentColumns
        {
            get { return independentColumns; }
        }

        /// <summary>
        /// Gets the readonly fields in the list.
        /// </summary>
        public List<DataColumn> ReadOnlyColumns
        {
            get { return readOnlyColumns; }
        }

        /// <summary>
        /// Gets the map of content type sources.
        /// </summary>
        public Dictionary<string, ContentTypeSource> ContentTypeSources
        {
            // Starts as an empty dictionary from the constructor and is null after Dispose.
            get { return contentTypeSources; }
        }

        /// <summary>
        /// Gets the possible choice values of the list fields.
        /// </summary>
        public Dictionary<RemoteSiteModel.RemoteListField, System.Collections.Specialized.StringCollection> ChoiceValues
        {
            // Holds entries only for the two choice-like field types handled by AddChoiceValues.
            get { return qz; }
        }

        /// <summary>
        /// Gets the fieldtype information for the Ealist fields.
        /// </summary>
        public Dictionary<string, RemoteSiteModel.RemoteListField> FieldMap
        {
            get { return qy; }
        }

        /// <summary>
        /// Lookup fields found while matching columns; Dispose processes, clears and nulls this
        /// list, after which the property returns null.
        /// </summary>
        public List<RemoteSiteModel.RemoteListField> LookupDependencies
        {
            get { return rf; }
        }

        /// <summary>
        /// Gets the name of the bucket.
        /// </summary>
        public string BucketName { get { return bucketName; } }

        /// <summary>
        /// Filter string passed to the constructor, returned unchanged.
        /// </summary>
        public string SearchQueryFilter { get { return searchQueryFilter; } }

        /// <summary>
        /// Adds a field to be cleaned up when this instance is disposed.
        /// </summary>
        /// <param name="field">Object of EAList Field</param>
        internal void AddTemporaryField(RemoteSiteModel.RemoteListField field)
        {
            // Fields are added without a duplicate check, and once Dispose has set kiedX to null
            // further calls are ignored.
            try
            {
                if (kiedX != null)
                {
                    kiedX.Add(field);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.ρ(), ex.Message);
            }

        }

        /// <summary>
        /// Fields gathered by PopulateLookupFields, possibly with duplicates; Dispose leaves this
        /// list untouched.
        /// </summary>
        public List<RemoteSiteModel.RemoteListField> LookupFields
        {
            get { return rg; }
        }


        /// <summary>
        /// Releases all resources used by this instance.
        /// </summary>
        public void Dispose()
        {
            // currentList and qw are disposed and set to null, so a second Dispose skips them.
            if (currentList != null) { currentList.Dispose(); currentList = null; }
            if (qw != null) { qw.Dispose(); qw = null; }
            // The maps and column lists are dropped rather than cleared, so a caller holding one
            // keeps its contents while the properties return null.
            qy = null;
            qz = null;
            ra = null;
            dependentColumns = null;
            independentColumns = null;
            contentTypeSources = null;
            // RemoveUploadedFiles runs after both list objects have been disposed and sets rf and
            // kiedX to null, so a later Dispose does nothing there.
            RemoveUploadedFiles();
            rh = null;
            sdTYiZ = null;
        }

        /// <summary>
        /// Removes the uploaded source files.
        /// </summary>
        private void RemoveUploadedFiles()
        {
            // rf is processed first, then kiedX, each with the same steps.
            if (rf != null)
            {
                try
                {
                    foreach (var item in rf)
                    {
                        // fileName starts empty so the failure log still has a value when BYp5WZ
                        // itself throws.
                        string fileName = string.Empty;
                        try
                        {
                            // The value from BYp5WZ is logged before and after the call to
                            // __n808e5c89e141c79fa6a11772, so a log with only the first entry
                            // points to the call that failed.
                            fileName = item.BYp5WZ();
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.μ(), fileName, a.y.ν());
                            item.__n808e5c89e141c79fa6a11772();
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.μ(), fileName, a.y.ξ());
                        }
                        catch (Exception ex)
                        {
                            // One item's failure is logged with its name and the loop moves on to
                            // the next item.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.μ(), a.y.ο(), fileName, ex.Message);
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.μ(), ex.Message);
                }
                finally
                {
                    // The finally block clears and nulls rf even if the loop threw, so these items
                    // are not processed again.
                    rf.Clear();
                    rf = null;
                }
            }
            // kiedX holds fields added through AddTemporaryField and goes through the same steps
            // as rf.
            if (kiedX != null)
            {
                try
                {
                    foreach (var item in kiedX)
                    {
                        string fileName = string.Empty;
                        try
                        {
                            fileName = item.BYp5WZ();
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.π(), fileName, a.y.ν());
                            item.__n808e5c89e141c79fa6a11772();
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.π(), fileName, a.y.ξ());
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.π(), a.y.ο(), fileName, ex.Message);
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(a.y.λ(), a.y.π(), ex.Message);
                }
                finally
                {
                    // kiedX is cleared and nulled as rf was, which also makes later
                    // AddTemporaryField calls do nothing.
                    kiedX.Clear();
                    kiedX = null;
                }
            }
        }
    }
}
