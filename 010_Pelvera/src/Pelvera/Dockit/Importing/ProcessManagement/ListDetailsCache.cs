using System;
using System.Data;
using System.Linq;
using System.Collections;
using System.Collections.Generic;
using Pelvera.DMS.Controls;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Windows.Application.Logging;
using System.Collections.Specialized;
using System.Globalization;
using Pelvera.SharePoint.Lists;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class ListDetailsCache : IDisposable
    {
        string _verifySystemDateUpdate = String.Empty;
        string _verifySystemUserUpdate = String.Empty;
        List<string> _defaultFields;
        List<string> _unavailableFields;
        List<string> _taxonomyHiddenNoteFields;
        Metadata _metadata;
        MappingSettings _mappingsettings;
        Dictionary<ListField, string> _managedMetadataFieldCollection = new Dictionary<ListField, string>();

        /// <summary>
        /// Builds every lookup the import needs from the library's fields in one pass per mapping
        /// mode. Automatic mapping matches fields to source columns by name. Fixed mapping uses the
        /// user's column mappings, and for non-selected metadata it also takes name matches from
        /// the source columns. A failure on a single field is logged and the next field is
        /// processed. A failure outside the per-field handlers records Error for both library
        /// activities and is rethrown.
        /// </summary>
        public ListDetailsCache(List list, List<DataColumn> dataTableColumns, Metadata metadata, MappingSettings mappingsettings, string verifysystemdateUpdate, string verifysystemuserUpdate)
        {
            
            bool isError = false;
            _verifySystemDateUpdate = verifysystemdateUpdate;
            _verifySystemUserUpdate = verifysystemuserUpdate;
            _metadata = metadata;
            _mappingsettings = mappingsettings;
            try
            {
                _list = list;
                _validExternalColumns = new Dictionary<DataColumn, ListField>();
                _validSpecificColumns = new Dictionary<MappingColumns, ListField>();
                _validMetadataColumns = new Dictionary<MappingColumns, ListField>();
                _validFunctionlColumns = new Dictionary<MappingColumns, ListField>();
                _validFilePropertyColumns = new Dictionary<MappingColumns, ListField>();
                _unavailableFields = new List<string>();
                _defaultFields = new List<string>();
                _validColumns = new List<ListField>();
                _choiceFields = new Dictionary<ListField, StringCollection>();
                _skippedFields = new List<ListField>();
                _localCachingFields = new Dictionary<ListField, ListField>();
                _taxonomyHiddenNoteFields = new List<string>();
                _unMappedRequiredFields = new List<ListField>();

             
                // These entries are compared with field.Type, not with the field name, and case is
                // ignored. A required field whose Type is listed here is never reported as
                // unmapped.
                _defaultFields.Add(TaskConstants.GAP);
                _defaultFields.Add(TaskConstants.PROCESS_STATUS);

              
                // Everything below relies on the collections created above. They are created
                // before this check, so the properties never return null collections, even when no
                // field is processed.
                if (!(list == null))
                {
                   //adding metadata fields in validfields

                    if (_metadata.ColumnMappingOptions == ColumnMappingOptions.UseDefault)
                    {
                        // With automatic mapping, only the non-selected metadata option matches
                        // fields to spreadsheet columns. With ImportSelected, fields are only
                        // classified and checked as required, and nothing becomes a valid column.
                        if (_metadata.MetadataOption != MetadataOptions.ImportSelected)
                        {
                     
                           //CSV
                            if (!(dataTableColumns == null))
                            {
                                foreach (ListField field in list.Fields)
                                {
                                    try
                                    {
                                        // A field matches a source column when the column name
                                        // equals the field name, or the field name with "_x0020_"
                                        // turned into a space, ignoring case. For example, field
                                        // "Doc_x0020_Type" matches column "doc type". Columns
                                        // named PATH or STATUS never match, because they describe
                                        // the file row rather than library metadata. The query is
                                        // deferred, so Count() and First() each run it again over
                                        // the columns.
                                        IEnumerable<KeyValuePair<DataColumn, ListField>> items = from DataColumn column in dataTableColumns
                                                                                                 where ((string.Compare(field.Name, column.ColumnName, true) == 0 || string.Compare(field.Name.Replace("_x0020_", " "), column.ColumnName, true) == 0) && (!String.Equals(column.ColumnName, TaskConstants.PATH, StringComparison.InvariantCultureIgnoreCase)
                                                                                                 && (!String.Equals(column.ColumnName, TaskConstants.STATUS, StringComparison.InvariantCultureIgnoreCase))))
                                                                                                 select new KeyValuePair<DataColumn, ListField>(column, field);


                                         
                                        //adding hidden note field in taxonomy field
                                        if (field.Type == field.InternalName && !_taxonomyHiddenNoteFields.Contains(field.Type))
                                            {
                                                // Records the Type of any field whose Type equals
                                                // its InternalName. Later required checks skip any
                                                // field whose Type is in this list. This runs before
                                                // the required check for the same field, so such a
                                                // field is already excluded on its own pass.
                                                _taxonomyHiddenNoteFields.Add(field.Type);
                                            }

                                        
                                        // Only the first matching column is used. Any other column
                                        // with the same name, differing only in case, is ignored
                                        // for this field.
                                        if (items.Count() > 0)
                                        {
                                            DataColumn dataColumn = items.First().Key;
                                            ListField validField = items.First().Value;

                                            // A source column stays bound to the first field that
                                            // matched it. A later field with the same name still
                                            // becomes valid and is still checked for choices.
                                            if (!_validExternalColumns.ContainsKey(dataColumn))
                                            {
                                                _validExternalColumns.Add(dataColumn, validField);
                                            }

                                            // Choice values are captured for every matched field,
                                            // even when its column was already taken by an earlier
                                            // field.
                                            CheckChoiceField(validField);

                                            if (!(_validColumns.Contains(validField)))
                                            {
                                                _validColumns.Add(validField);
                                            }
                                        }

                                        // This inner try keeps a classification failure from
                                        // skipping the required-field check below. The failure is
                                        // logged and recorded as an Error for content type
                                        // reading.
                                        try
                                        {
                                            // Each of these fields is stored in a single slot, so
                                            // the last field of a given type in list.Fields wins.
                                            // The keywords field must match the managed metadata
                                            // Type and also have the keywords name as its
                                            // TypeAsString.
                                            if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_ID_FIELD_TYPE))
                                            {
                                                _contentTypeField = field;
                                            }
                                            else if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_IDFIELD_TYPE))
                                            {
                                                _contentTypeIDField = field;
                                            }
                                            else if (string.Equals(field.Type, TaskConstants.MANAGED_METADATA_FIELD_TYPE) && string.Equals(field.TypeAsString, TaskConstants.MANAGED_KEYWORDS_FIELD_INTERNAL_NAME))
                                            {
                                                _managedKeywordsField = field;
                                            }

                                            // The status is reported once per field, not once per
                                            // list.
                                            TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Validated);
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "Managed Metadata Field  Adding", ex.Message);
                                            TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Error);
                                        }

                                        // A required field is reported as unmapped only if all of
                                        // these hold: its Type is not a default field, it did not
                                        // become valid, its Type is not in the taxonomy list, and
                                        // it is not already listed. The check comes after
                                        // matching, so a field matched on this pass is not
                                        // reported.
                                        if (field.Required && !Enumerable.Contains<string>(_defaultFields, field.Type, StringComparer.InvariantCultureIgnoreCase) && !_validColumns.Contains(field) && !_taxonomyHiddenNoteFields.Contains(field.Type) && !_unMappedRequiredFields.Contains(field))
                                        {
                                            _unMappedRequiredFields.Add(field);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "List Details  Automap CSV -", new object[] { field.Name, ex.Message });
                                    }
                                }
                            }
                            else
                            {
// Automap Sharepoint
                                foreach (ListField field in list.Fields)
                                {
                                    try
                                    {
                                        //adding hidden note field in taxonomy field
                                        if (field.Type == field.InternalName && !_taxonomyHiddenNoteFields.Contains(field.Type))
                                        {
                                            _taxonomyHiddenNoteFields.Add(field.Type);
                                        }

                                        try
                                        {
                                            if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_ID_FIELD_TYPE))
                                            {
                                                _contentTypeField = field;
                                            }
                                            else if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_IDFIELD_TYPE))
                                            {
                                                _contentTypeIDField = field;
                                            }
                                            else if (string.Equals(field.Type, TaskConstants.MANAGED_METADATA_FIELD_TYPE) && string.Equals(field.TypeAsString, TaskConstants.MANAGED_KEYWORDS_FIELD_INTERNAL_NAME))
                                            {
                                                _managedKeywordsField = field;
                                            }

                                            TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Validated);
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "Managed Metadata Field  Adding", ex.Message);
                                            TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Error);
                                        }
                                        // No columns are matched in this branch, so the
                                        // valid-column test is left out. Every required field that
                                        // passes the other conditions is reported.
                                        if (field.Required && !Enumerable.Contains<string>(_defaultFields, field.Type, StringComparer.InvariantCultureIgnoreCase) && !_taxonomyHiddenNoteFields.Contains(field.Type) && !_unMappedRequiredFields.Contains(field))
                                        {
                                            _unMappedRequiredFields.Add(field);
                                        }

                                        // This repeats the classification above for the same
                                        // field. It assigns the same slots and reports content
                                        // type reading a second time for each field.
                                        try
                                        {
                                            if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_ID_FIELD_TYPE))
                                            {
                                                _contentTypeField = field;
                                            }
                                            else if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_IDFIELD_TYPE))
                                            {
                                                _contentTypeIDField = field;
                                            }
                                            else if (string.Equals(field.Type, TaskConstants.MANAGED_METADATA_FIELD_TYPE) && string.Equals(field.TypeAsString, TaskConstants.MANAGED_KEYWORDS_FIELD_INTERNAL_NAME))
                                            {
                                                _managedKeywordsField = field;
                                            }

                                            TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Validated);
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "Managed Metadata Field  Adding", ex.Message);
                                            TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Error);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "List Details  Automap SHAREPOINT -", new object[] { field.Name, ex.Message });
                                    }
                                }
                            
                                //Automap Sharepoint End
                            }
                        }
                        else
                        {
                            // ImportSelected under automatic mapping. Fields are only classified
                            // and checked as required, and no valid columns are produced.
                            foreach (ListField field in list.Fields)
                            {
                                try
                                {
                                    //adding hidden note field in taxonomy field
                                    if (field.Type == field.InternalName && !_taxonomyHiddenNoteFields.Contains(field.Type))
                                    {
                                        _taxonomyHiddenNoteFields.Add(field.Type);
                                    }

                                    try
                                    {
                                        if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_ID_FIELD_TYPE))
                                        {
                                            _contentTypeField = field;
                                        }
                                        else if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_IDFIELD_TYPE))
                                        {
                                            _contentTypeIDField = field;
                                        }
                                        else if (string.Equals(field.Type, TaskConstants.MANAGED_METADATA_FIELD_TYPE) && string.Equals(field.TypeAsString, TaskConstants.MANAGED_KEYWORDS_FIELD_INTERNAL_NAME))
                                        {
                                            _managedKeywordsField = field;
                                        }

                                        TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Validated);
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "Managed Metadata Field  Adding", ex.Message);
                                        TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Error);
                                    }
                                    if (field.Required && !Enumerable.Contains<string>(_defaultFields, field.Type, StringComparer.InvariantCultureIgnoreCase) && !_taxonomyHiddenNoteFields.Contains(field.Type) && !_unMappedRequiredFields.Contains(field))
                                    {
                                        _unMappedRequiredFields.Add(field);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "List Details  Automap Selected -", new object[] { field.Name, ex.Message });
                                }
                            }
                        }
                    }
                    else
                    {
                        //Fixed Mapping
                        try
                        {
                            // Fixed mapping with selected metadata. Only the user's mappings
                            // decide which fields are valid. Source spreadsheet columns are not
                            // consulted.
                            if (_metadata.MetadataOption == MetadataOptions.ImportSelected)
                            {
                               
                                foreach (ListField field in list.Fields)
                                {
                                    try
                                    {
                                        //adding hidden note field in taxonomy field
                                       if (field.Type == field.InternalName && !_taxonomyHiddenNoteFields.Contains(field.Type))
                                            {
                                                _taxonomyHiddenNoteFields.Add(field.Type);
                                            }

                                        ListField validField = null;
                                        MappingColumns mapping = null;

                                      //Metadata fields mapping mapping

                                        var metaData = from MappingColumns mapCol in _mappingsettings.ColumnMapping.Columns
                                                       where ((string.Compare(field.Name, mapCol.Destination, true) == 0 || string.Compare(field.Name.Replace("_x0020_", " "), mapCol.Destination, true) == 0) && (string.Compare(mapCol.Destination, field.Name, true) == 0))
                                                       select new { mapCol = mapCol, field = field };
                                        
                                       

                                        // Only the first mapping that targets this field is used.
                                        // Other mappings with the same destination are not
                                        // classified here.
                                        if (metaData.Count() > 0)
                                        {
                                            validField = metaData.First().field;
                                            mapping = metaData.First().mapCol;
                                          
                                            // The mapping type decides which lookup receives the
                                            // pair, and types are compared ignoring case. File and
                                            // folder properties share one lookup. A mapping of any
                                            // other type still makes the field valid and is still
                                            // checked for choices.
                                            if (string.Equals(mapping.type, TaskConstants.METADATA, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (!_validMetadataColumns.ContainsKey(mapping))
                                                {
                                                    _validMetadataColumns.Add(mapping, validField);
                                                }
                                            }
                                            else if (string.Equals(mapping.type, TaskConstants.FILE_PROPERTY, StringComparison.InvariantCultureIgnoreCase) || string.Equals(mapping.type, TaskConstants.FOLDER_PROPERTY, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (!_validFilePropertyColumns.ContainsKey(mapping))
                                                {
                                                    _validFilePropertyColumns.Add(mapping, validField);
                                                }
                                            }
                                            else if (string.Equals(mapping.type, TaskConstants.SPECIFIC, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (!_validSpecificColumns.ContainsKey(mapping))
                                                {
                                                    _validSpecificColumns.Add(mapping, validField);
                                                }
                                            }
                                            else if (string.Equals(mapping.type, TaskConstants.FUNCTIONAL, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (!_validFunctionlColumns.ContainsKey(mapping))
                                                {
                                                    _validFunctionlColumns.Add(mapping, validField);
                                                }
                                            }

                                            // A field counts as valid whatever its mapping type.
                                            // This is what keeps it out of the unmapped-required
                                            // list below.
                                            if (!(_validColumns.Contains(validField)))
                                            {
                                                _validColumns.Add(validField);
                                            }

                                            CheckChoiceField(validField);
                                        }

                                        try
                                        {
                                            if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_ID_FIELD_TYPE))
                                            {
                                                _contentTypeField = field;
                                            }
                                            else if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_IDFIELD_TYPE))
                                            {
                                                _contentTypeIDField = field;
                                            }
                                            else if (string.Equals(field.Type, TaskConstants.MANAGED_METADATA_FIELD_TYPE) && string.Equals(field.TypeAsString, TaskConstants.MANAGED_KEYWORDS_FIELD_INTERNAL_NAME))
                                            {
                                                _managedKeywordsField = field;
                                            }

                                            TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Validated);
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "Managed Metadata Field  Adding", ex.Message);
                                            TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Error);
                                        }

                                        if (field.Required && !Enumerable.Contains<string>(_defaultFields, field.Type, StringComparer.InvariantCultureIgnoreCase) && !_validColumns.Contains(field) && !_taxonomyHiddenNoteFields.Contains(field.Type) && !_unMappedRequiredFields.Contains(field))
                                        {
                                           _unMappedRequiredFields.Add(field);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "List Details  Fixed Mapping -", new object[] { field.Name, ex.Message });
                                    }
                                }
                                // This runs after the loop because it compares every mapping
                                // destination against the complete valid-column list.
                                _unavailableFields = GetUnAvailableColumns();
                            }
                            else
                            {
                                //adding metadata fields in _ValidFields
                                foreach (ListField field in list.Fields)
                                {
                                    try
                                    {
                                        //adding hidden note field in taxonomy field
                                       if (field.Type == field.InternalName && !_taxonomyHiddenNoteFields.Contains(field.Type))
                                            {
                                                _taxonomyHiddenNoteFields.Add(field.Type);
                                            }


                                        DataColumn dataColumn = null;
                                        ListField listField = null;
                                        ListField validField = null;
                                        MappingColumns mappingColumn = null;

                                         //CSV
                                        if (!(dataTableColumns == null))
                                        {
                                            IEnumerable<KeyValuePair<DataColumn, ListField>> items = from DataColumn column in dataTableColumns
                                                                                                     where ((string.Compare(field.Name, column.ColumnName, true) == 0 || string.Compare(field.Name.Replace("_x0020_", " "), column.ColumnName, true) == 0) && (!String.Equals(column.ColumnName, TaskConstants.PATH, StringComparison.InvariantCultureIgnoreCase)
                                                                                                     && (!String.Equals(column.ColumnName, TaskConstants.STATUS, StringComparison.InvariantCultureIgnoreCase))))
                                                                                                     select new KeyValuePair<DataColumn, ListField>(column, field);
                                                                                                     
                                            if (items.Count() > 0)
                                            {
                                                dataColumn = items.First().Key;
                                                listField = items.First().Value;

                                                // In this branch, a field becomes valid and has its
                                                // choices read only when its column was newly bound.
                                                // If an earlier field already took the column, this
                                                // field stays unmatched unless a mapping claims it
                                                // below.
                                                if (!_validExternalColumns.ContainsKey(dataColumn))
                                                {
                                                    _validExternalColumns.Add(dataColumn, listField);

                                                    if (!(_validColumns.Contains(listField)))
                                                    {
                                                        _validColumns.Add(listField);
                                                    }

                                                    CheckChoiceField(listField);
                                                }
                                            }

                                        }

                                        // Sharepoint & Mapping
                                        var metaData = from MappingColumns mapCol in _mappingsettings.ColumnMapping.Columns
                                                       where ((string.Compare(field.Name, mapCol.Destination, true) == 0 || string.Compare(field.Name.Replace("_x0020_", " "), mapCol.Destination, true) == 0) && (string.Compare(mapCol.Destination, field.Name, true) == 0))
                                                       select new { mapCol = mapCol, field = field };

                               

                                        if (metaData.Count() > 0)
                                        {
                                            validField = metaData.First().field;
                                            mappingColumn = metaData.First().mapCol;

                                            // A metadata mapping takes priority over a name match.
                                            // Any source column named like the destination is
                                            // unbound, so its values are not written twice. This
                                            // only applies when source columns exist.
                                            if (string.Equals(mappingColumn.type, TaskConstants.METADATA, StringComparison.InvariantCultureIgnoreCase) && dataTableColumns!=null)
                                            {
                                                 DataColumn externalColumn = dataTableColumns.Find(delegate(DataColumn column)
                                                {
                                                    return string.Equals(column.ColumnName, mappingColumn.Destination, StringComparison.InvariantCultureIgnoreCase);
                                                });

                                                DataColumn sourceColumn = dataTableColumns.Find(delegate(DataColumn column)
                                                 {
                                                     return string.Equals(column.ColumnName, mappingColumn.Source, StringComparison.InvariantCultureIgnoreCase);
                                                 });

                                                if (externalColumn != null)
                                                 { 
                                                    // The key is checked first, but Dictionary.Remove
                                                    // also just returns false for a missing key.
                                                    if (_validExternalColumns.Keys.Contains(externalColumn)){ _validExternalColumns.Remove(externalColumn); }
                                                 
                                                 }

                                                if (!_validMetadataColumns.ContainsKey(mappingColumn))
                                                {
                                                    _validMetadataColumns.Add(mappingColumn, validField);
                                                }
                                            }
                                            else if (string.Equals(mappingColumn.type, TaskConstants.FILE_PROPERTY, StringComparison.InvariantCultureIgnoreCase) || string.Equals(mappingColumn.type, TaskConstants.FOLDER_PROPERTY, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (!_validFilePropertyColumns.ContainsKey(mappingColumn))
                                                {
                                                    _validFilePropertyColumns.Add(mappingColumn, validField);
                                                }
                                            }
                                            else if (string.Equals(mappingColumn.type, TaskConstants.SPECIFIC, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (!_validSpecificColumns.ContainsKey(mappingColumn))
                                                {
                                                    _validSpecificColumns.Add(mappingColumn, validField);
                                                }
                                            }
                                            else if (string.Equals(mappingColumn.type, TaskConstants.FUNCTIONAL, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                if (!_validFunctionlColumns.ContainsKey(mappingColumn))
                                                {
                                                    _validFunctionlColumns.Add(mappingColumn, validField);
                                                }
                                            }


                                            // Any automatic binding of a source column to this
                                            // mapped field's name is dropped, for every mapping
                                            // type. This comparison is case-sensitive, unlike the
                                            // match above. A column "title" stays bound when the
                                            // field is "Title", unless the metadata step above
                                            // removed it.
                                            if (dataTableColumns != null)
                                            {
                                                DataColumn internalColumn = dataTableColumns.Find(delegate(DataColumn externalColumns)
                                                {
                                                    return string.Equals(externalColumns.ColumnName, field.Name);
                                                });

                                                if (internalColumn != null)
                                                { _validExternalColumns.Remove(internalColumn); }
                                            }

                                            // The field stays valid even when its automatic column
                                            // binding was removed, because the mapping now
                                            // supplies its value.
                                            if (!(_validColumns.Contains(validField)))
                                            {
                                                _validColumns.Add(validField);
                                            }

                                            CheckChoiceField(validField);
                                        }


                              
                                            // This is inside the per-field try, so a failure here
                                            // is logged and the loop continues with the next
                                            // field.
                                            try
                                            {
                                                if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_ID_FIELD_TYPE))
                                                {
                                                    _contentTypeField = field;
                                                }
                                                else if (string.Equals(field.Type, TaskConstants.CONTENT_TYPE_IDFIELD_TYPE))
                                                {
                                                    _contentTypeIDField = field;
                                                }
                                                else if (string.Equals(field.Type, TaskConstants.MANAGED_METADATA_FIELD_TYPE) && string.Equals(field.TypeAsString, TaskConstants.MANAGED_KEYWORDS_FIELD_INTERNAL_NAME))
                                                {
                                                    _managedKeywordsField = field;
                                                }

                                                TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Validated);
                                            }
                                            catch (Exception ex)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "Managed Metadata Field  Adding", ex.Message);
                                                TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Error);
                                            }

                                            // The check comes after both name matching and
                                            // mapping, so a required field reached by either route
                                            // is not reported.
                                            if (field.Required && !Enumerable.Contains<string>(_defaultFields, field.Type, StringComparer.InvariantCultureIgnoreCase) && !_validColumns.Contains(field) && !_taxonomyHiddenNoteFields.Contains(field.Type) && !_unMappedRequiredFields.Contains(field))
                                            {
                                                _unMappedRequiredFields.Add(field);
                                            }
                                
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "List Details  Automap & Fixed Mapping -", new object[] { ex.Message, field.Type });
                                    }
                                }

                                // This runs after all fields are done, so destinations resolved by
                                // name matching as well as by mapping are counted as available.
                                _unavailableFields = GetUnAvailableColumns();
                            }
                        }
                        catch (Exception ex)
                        {
                            // An exception escaping a fixed-mapping loop ends processing of the
                            // remaining fields. It only suppresses the Validated report for column
                            // reading and is not rethrown.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "List Details", ex.Message);
                            isError = true;
                        }


                        // Column reading is reported as Validated only on the fixed-mapping path.
                        // The automatic paths never report this activity as validated.
                        if (!isError)
                        {
                            TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, list.TaskLibraryId, TaskValidationStatus.Validated);
                        }
                    }


                }
                else
                {
                    TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, string.Empty, TaskValidationStatus.Error);
                    TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, string.Empty, TaskValidationStatus.Error);
                }

            }
            catch (Exception ex)
            {
                // The error is recorded for both activities, and then the exception is passed on
                // to the caller. No partly built cache is returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, TaskConstants.PR_CATEGORY_IMPORTER, ex.Message);
                TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, list.TaskLibraryId, TaskValidationStatus.Error);
                TaskValidator.CheckSumUpdater.UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, list.TaskLibraryId, TaskValidationStatus.Error);
                throw;
            }
        }

        public List List
        {
            get { return _list; }
        }

        public List<ListField> UNMappedRequiredFields
        {
            get { return _unMappedRequiredFields; }
        }

        public System.Collections.ObjectModel.ReadOnlyCollection<ListField> ValidFields
        {
            // This returns a read-only wrapper over the live list. Callers cannot add fields, but
            // they see any later changes.
            get { return _validColumns.AsReadOnly(); }
        }

        public ListField ContentTypeField
        {
            get { return _contentTypeField; }

        }

        public ListField ContentTypeIDField
        {
            get { return _contentTypeIDField; }

        }

        public ListField ManagedKeywordsField
        {
            get { return _managedKeywordsField; }

        }

        /// <summary>
        /// This is created empty and only exposed here. Callers fill it themselves.
        /// </summary>
        public Dictionary<ListField, ListField> LocalCachingFields
        {
            get { return _localCachingFields; }
        }

        public Dictionary<ListField, string> ManagedMetadataFieldCollection
        {
            get
            {
                return _managedMetadataFieldCollection;
            }
        }

        public Dictionary<ListField, StringCollection> ChoiceFields
        {
            get { return _choiceFields; }
            // Replacing the dictionary also changes where CheckChoiceField stores later entries.
            set { _choiceFields = value; }
        }

        public Dictionary<DataColumn, ListField> ValidExternalColumns
        {
            get { return _validExternalColumns; }
        }

        public Dictionary<MappingColumns, ListField> validMetadataColumns
        {
            get { return _validMetadataColumns; }
        }

        public Dictionary<MappingColumns, ListField> ValidSpecificColumns
        {
            get { return _validSpecificColumns; }
        }

        public Dictionary<MappingColumns, ListField> ValidFunctionalColumns
        {
            get { return _validFunctionlColumns; }
        }

        public Dictionary<MappingColumns, ListField> ValidFilePropertyColumns
        {
           get { return _validFilePropertyColumns; }
        }

        public List<string> unavailableColumns
        {
            get { return _unavailableFields; }
        }

        public string VerifySystemDateUpdate
        {
            get { return _verifySystemDateUpdate; }
        }

        public string VerifySystemUserUpdate
        {
            get { return _verifySystemUserUpdate; }
        }

        public List<string> TaxHTFields
        {
            get { return _taxonomyHiddenNoteFields; }
        }

        /// <summary>
        /// Records a copy of the allowed values for choice and multi-choice fields only. Other
        /// field types are ignored. The first call for a field wins, and later calls do not refresh
        /// its values.
        /// </summary>
        private void CheckChoiceField(ListField field)
        {
            if (string.Equals(field.TypeAsString, TaskConstants.CHOICE_TYPE_INFO, StringComparison.InvariantCultureIgnoreCase) ||
                string.Equals(field.TypeAsString, TaskConstants.MULTICHOICE_TYPE_INFO, StringComparison.InvariantCultureIgnoreCase))
            {
                // create a new collection because the stringcollection assigned from 
                // sharepoint lacks cloning capability
                string[] choices = new string[field.Choices.Count];
                // Copying into a new array and a new StringCollection gives the cache values that
                // are independent of the field's own collection.
                field.Choices.CopyTo(choices, 0);

                StringCollection choiceValues = new StringCollection();
                choiceValues.AddRange(choices);

                if (!_choiceFields.ContainsKey(field))
                {
                    _choiceFields.Add(field, choiceValues);
                }
                choices = null;
            }
        }

        private List<string> GetUnAvailableColumns()
        {
            List<string> unAvailableColumns = new List<string>();
            // With no mappings, the result is an empty list and nothing is reported unavailable.
            if (_mappingsettings.ColumnMapping.Columns.Count() > 0)
            {
                // A destination is unavailable when no valid field's raw name equals it, ignoring
                // case. The inner filter also accepts the space form of the name, but the outer
                // Contains compares the raw name. For example, destination "Doc Type" with valid
                // field "Doc_x0020_Type" is still reported. Duplicate destinations are reported
                // once per mapping.
                IEnumerable<string> unAvailableMappingColumns = from MappingColumns mapCol in _mappingsettings.ColumnMapping.Columns
                                                                select new
                                                                {
                                                                    mapCol = mapCol,
                                                                    validCollection = from e in _validColumns
                                                                                      where (e.Name.ToLower() == mapCol.Destination.ToLower() || e.Name.Replace("_x0020_", " ").ToLower() == mapCol.Destination.ToLower())
                                                                                      select e.Name
                                                                } into e
                                                                where !e.validCollection.Contains(e.mapCol.Destination, StringComparer.InvariantCultureIgnoreCase)
                                                                select e.mapCol.Destination;

                unAvailableColumns.AddRange(unAvailableMappingColumns);
            }
            return unAvailableColumns;
        }
       
        //Gathering the skip fields to skip while processing.
        private void GatherFieldsToBeSkipped()
        {
            // The list is cleared first, so calling this again rebuilds the list instead of piling
            // up entries.
            _skippedFields.Clear();

            try
            {

                // Each setting that takes its value from a column adds every list field named
                // after that column, ignoring case. If one field is named in two settings, it is
                // added twice, which Contains handles without trouble.
                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FileCreatedDateOptions ==
                    SystemDateUpdateOptions.MetadataFileColumn)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FileCreatedDate, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }

                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FileModifiedDateOptions ==
                    SystemDateUpdateOptions.MetadataFileColumn)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FileModifiedDate, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }
                

                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FolderCreatedDateOptions ==
                    SystemDateUpdateOptions.MetadataFileColumn)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FolderCreatedDate, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }

                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FolderModifiedDateOptions ==
                    SystemDateUpdateOptions.MetadataFileColumn)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FolderModifiedDate, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }

                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FolderCreatedByOptions ==
                    SystemUserUpdateOptions.MetadataFileColumn)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FolderCreatedBy, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }

                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FolderModifiedByOptions ==
                    SystemUserUpdateOptions.MetadataFileColumn)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FolderModifiedBy, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }

                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FileCreatedByOptions ==
                    SystemUserUpdateOptions.MetadataFileColumn)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FileCreatedBy, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }

                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FileModifiedByOptions ==
                    SystemUserUpdateOptions.MetadataFileColumn)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FileModifiedBy, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }

                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FileContentTypeOption ==
                    ContentTypeOptions.FromMetadata)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FileContentType, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }

                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FolderContentTypeOption ==
                    ContentTypeOptions.FromMetadata)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FolderContentType, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }

                // In the mixed approval mode, both the status column and the comment column are
                // skipped, because their values drive approval rather than being written as
                // ordinary metadata.
                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FileContentApprovalStatus == ContentApprovalStatusOptions.MetadataFileColumn)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FileContentApprovalStatusColumnName, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                        else if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FileContentApprovalStatusComment, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }

                if (_mappingsettings != null && _mappingsettings.MetadataSettings.FolderContentApprovalStatus == ContentApprovalStatusOptions.MetadataFileColumn)
                {
                    foreach (ListField field in _list.Fields)
                    {
                        if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FolderContentApprovalStatusColumnName, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                        else if (string.Compare(field.Name, _mappingsettings.MetadataSettings.FolderContentApprovalStatusComment, true, CultureInfo.InvariantCulture) == 0)
                        {
                            _skippedFields.Add(field);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Fields added before the failure remain in the list, so skipping may be partial.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "Field To Be Skipped", ex.Message);
            }
        }


        /// <summary>
        /// A null field counts as skipped, so callers never try to write it. Every positive result
        /// is logged, so the log grows with each call.
        /// </summary>
        private bool IsFieldToBeSkipped(ListField field)
        {
            if (field != null)
            {
                if (_skippedFields != null && _skippedFields.Contains(field))
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskConstants.PR_CATEGORY_IMPORTER, "Field To Be Skipped", field.Name);
                    return true;
                }

                return false;
            }

            return true;
        }

        #region IDisposable Members

        /// <summary>
        /// No resources are released here. Dispose has no effect.
        /// </summary>
        public void Dispose()
        {
        }

        #endregion
    }
}
