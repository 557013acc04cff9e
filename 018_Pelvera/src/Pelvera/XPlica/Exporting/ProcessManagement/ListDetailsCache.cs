using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.SharePoint.Remoting;
using Pelvera.Common.Utilities;
using Pelvera.DMS.API;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    #region ListDetailsCache Class
    /// <summary>
    /// Class to cache the list details for faster access.
    /// </summary>
    internal partial class ListDetailsCache : IDisposable
    {
        #region Private declarations

        private TaskSettings _taskSettings;
        private MappingSettings _columnMappingSettings;
        private ColumnCreationOptionsmanager _columnCreationOptionsManager;
        private UserMappingSettings _userMappingSettings;
        private List<string> _sourceListUnavailableFields;
        private List<string> _sourceListSystemFields;
        private List<string> _sourceListUnavailableViews;
        private List<string> _siteColumns;
        private Dictionary<string, ContentTypeSource> _usedContentTypes;
        private List<DataColumn> _externalSourceAssociatedColumns;
        private bool _isSiteMigration;
        private SPMetadataRemoteUpdater _x64Updater;
        private bool _canProceedFileMigration = true;
        private bool _isSafeQueryExecutionStartedOnSourceList;
        private bool _isTaskValidationRun;
        private TaskRunnerCore _taskRunnerCore;
        private bool _canProceedMigration = true;
        private string _fieldErrorDescription = string.Empty;
        public bool _idAssociationRequested;

        #endregion

        #region Constructors

        public ListDetailsCache(DocLibrary sourceList, DocLibrary destinationList, TaskSettings taskSettings,
            List<DataColumn> columns, SPMetadataRemoteUpdater x64Updater, bool isSiteMigration, SPWeb targetWeb, TaskRunnerCore taskRunnerCore, bool isTaskValidationRun)
        {
            // Any exception during setup is logged and rethrown, so a caller never receives a
            // partly built cache.
            try
            {
                this._sourceList = sourceList;
                this._destinationList = destinationList;
                this._taskSettings = taskSettings;
                this._x64Updater = x64Updater;
                this._isSiteMigration = isSiteMigration;
                this._isTaskValidationRun = isTaskValidationRun;
                this._fieldErrorDescription = string.Empty;
                // The target web comes from the destination list when one is given. The targetWeb
                // argument is used only when the destination list is null.
                if (this._destinationList != null)
                    this._targetWeb = this._destinationList.Web;
                else
                    this._targetWeb = targetWeb;
                this._taskRunnerCore = taskRunnerCore;
                // The mapping, column-creation and user templates are all loaded from the task's
                // lookup settings before any association runs. AssociateExternalSourceFields and
                // IsFieldUsedInMapping both read _columnMappingSettings.
                this._columnMappingSettings = MappingSettings.CreateInstance(this._taskSettings.Lookup.ColumnMappingTemplate);
                this._columnCreationOptionsManager = ColumnCreationOptionsmanager.CreateInstance(this._taskSettings.Lookup.ColumnCreationOptionTemplateName);
                this._userMappingSettings = UserMappingSettings.CreateInstance(this._taskSettings.Lookup.UserTemplateName, true);
                this._destinationListUpdateFields = new Dictionary<string, SPField>();
                this._destinationListChoiceUpdateFields = new Dictionary<SPField, StringCollection>();
                this._sourceLibraryMetadataColumns = new Dictionary<SPField, LibraryMetadataColumn>();
                this._externalSourceAssociatedFields = new Dictionary<DataColumn, SPField>();
                this._copyExternalSourceAssociatedFields = new Dictionary<SPField, DataColumn>();
                this._sourceListAssociatedFields = new Dictionary<SPField, SPField>();
                this._sourceListUnavailableFields = new List<string>();
                this._sourceListSystemFields = new List<string>();
                this._usedContentTypes = new Dictionary<string, ContentTypeSource>();
                this._externalSourceAssociatedColumns = new List<DataColumn>();
                this._specificValueFields = new Dictionary<SPField, MappingColumns>();
                this._MappedSystemFields = new Dictionary<string, SPField>();
                this._sourceListUnavailableViews = new List<string>();
                this._destinationListUpdateViews = new Dictionary<DMSView, DMSView>();
                this._destinationListCreateViews = new List<DMSView>();
                this._destinationListOverwriteViews = new List<DMSView>();
                this._localLookupCachingFields = new List<SPField>();
                this._localreferenceCachingFields = new List<SPField>();
                this._taxonomyHiddenNoteFields = new List<SPField>();
                this._defaultChoiceFields = new Dictionary<SPField, StringCollection>();
                this._defaultChoiceFields = new Dictionary<SPField, StringCollection>();
                _listWithLookupColumns = new Dictionary<DocLibrary, SPField>();
                _siteColumnsList = new Dictionary<SPField, SPField>();
                _siteColumns = new List<string>();
                // Field association runs only when there is a source list that is not a page
                // library. Views are associated in every case, including when the source list is
                // null.
                if (this._sourceList != null && this._sourceList.BaseTemplateType != DMSListType.DMSPage)
                {
                    // Special fields are associated first so that later steps can recognise them
                    // and skip them.
                    this.AssociateSpecialFields();
                    this.PrepareTaxonomyHiddenNoteFields();
                    this.AssociateDestinationListContentTypeFields();
                    // This call comes before AssociateExternalSourceFields.
                    // AddExternalColumnToList removes keys from _sourceLibraryMetadataColumns, so
                    // the source-list entries have to be there already for an override to displace
                    // them.
                    this.AssociateSourceListFields();
                    // The external source columns are associated after the source list fields.
                    // When override is enabled, a mapped external column replaces the source field
                    // that matches it by title or internal name.
                    this.AssociateExternalSourceFields(columns);
                    this.AssociateSpecificValueFields();
                    this.PrepareExternalSourceAssociatedColumns(columns);
                }
                this.AssociateSourceListViews();
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationTelemetry.DocumentMigrationProduct, MigrationTelemetry.DocumentMigrationProduct, exc.Message);
                throw;
            }
        }



        #endregion

        #region Private Methods

        /// <summary>
        /// Appends the string to string given.
        /// </summary>
        /// <param name="sourceRemarks"></param>
        /// <param name="newRemarks"></param>
        /// <returns></returns>
        private string AppendActionString(string sourceRemarks, string newRemarks)
        {
            // A separator is added only when the existing remarks are non-empty and do not already
            // end with the semicolon-space value. Empty remarks therefore become just the new
            // remarks, with no leading separator.
            string remarks = sourceRemarks;
            if (remarks != string.Empty && !remarks.EndsWith(Constants.SemiColonSpaceValue))
            {
                remarks = remarks + Constants.NewLineString;
            }
            remarks = remarks + newRemarks;
            return remarks;
        }
        private void AssociateDestinationListContentTypeFields()
        {
            try
            {
                // Associate the Item Content Type "Name" field
                this._contentTypeField = this._destinationList.Fields.Find(Constants.NameCase);

                // Associate the Item Content Type "ID" field
                this._contentTypeIDField = this._destinationList.Fields.Find(Constants.FieldInternalNameFolderContentTypeId);
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationTelemetry.DocumentMigrationProduct, MigrationTelemetry.LogDataAssociateDestinationFields, exc.Message);
            }
        }
        /// <summary>
        /// Returns true if the field passed is a Special field namely Name, ContentType and the folder count fields.
        /// </summary>
        /// <param name="field"></param>
        /// <returns></returns>
        private bool IsSpecialField(SPField field)
        {
            if (field != null)
            {
                // Check if the field is ContentType.
                if (field.FieldType == Constants.FieldInternalTypeHierarchy)
                {
                    return true;
                }

                if (string.Equals(field.InternalName, Constants.NameCase, StringComparison.InvariantCultureIgnoreCase))
                {
                    return true;
                }

                // Check if the field is the folder child count field
                if (field.FieldTypeInfo.Kind == SPFieldKind.Lookup && field.InternalName.Equals(Constants.FieldInternalNameFolderChildCount) && field.FieldType.Equals(Constants.FieldDisplayNameFolderChildCount))
                {
                    return true;
                }

                // Check if the field is the folder item count field
                if (field.FieldTypeInfo.Kind == SPFieldKind.Lookup && field.InternalName.Equals(Constants.FieldInternalNameFolderItemCount) && field.FieldType.Equals(Constants.FieldInternalNameFolderItemCount))
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Adds the external source column as a field to the field collection passed. The field collection is the associated fields of the destination list.
        /// </summary>
        /// <param name="fieldCollection"></param>
        /// <param name="column"></param>
        private void AddExternalColumnToList(IEnumerable<SPField> fieldCollection, DataColumn column)
        {
            // Override decides whether a matched destination field is queued for update. When it
            // is off, the association recorded just below is removed again.
            bool @override = this._taskSettings.Metadata.OverrideSharePointColumns;
            foreach (SPField field in fieldCollection)
            {
                try
                {
                    // The pairing is recorded before any check is made. Taxonomy-hidden and special
                    // fields skip the removal below and keep this entry. Add throws on a duplicate
                    // field, and the catch below logs that case.
                    this._copyExternalSourceAssociatedFields.Add(field, column);
                    // Taxonomy hidden-text fields and special fields are never queued for update
                    // from an external column.
                    if (this.TaxHTFields.Contains(field))
                    {
                        continue;
                    }
                    if (this.IsSpecialField(field))
                    {
                        continue;
                    }
                    // The first field whose entity properties are accessible ends the loop through
                    // the return below. That means at most one destination field is bound per
                    // external column.
                    if (field.EntityPropertiesAccessible())
                    {
                        if (@override)
                        {
                            // This is an alternate field to be updated in SharePoint. (If Override on this column is enabled)
                            this._destinationListUpdateFields[field.Title] = field;

                            // If the data type is Choice or MultiChoice then associate the choice fields.
                            this.AssociateDestinationListChoiceFields(field);

                            // Associate the caching fields.
                            this.AssociateDestinationListCachingFields(field);

                            IEnumerable<SPField> fieldsToBeMapped;
                            // The match against already-mapped source columns uses the same key,
                            // internal name or title, as the destination lookup. This keeps the
                            // removal consistent with how the field was found.
                            if (_taskSettings.Lookup.UseInternalNameForMapping)
                            {

                                fieldsToBeMapped = _sourceLibraryMetadataColumns.Keys.Cast<SPField>().Where(delegate (SPField mappedColumn)
                                {
                                    return string.Equals(mappedColumn.InternalName, field.InternalName, StringComparison.InvariantCultureIgnoreCase);
                                });


                                if (fieldsToBeMapped != null && fieldsToBeMapped.Count() > 0)
                                {
                                    // Only the first matching source column is removed. That stops
                                    // the external value and the source value from both being
                                    // written to the same destination field.
                                    _sourceLibraryMetadataColumns.Remove(fieldsToBeMapped.First());
                                }
                            }

                            else
                            {
                                fieldsToBeMapped = _sourceLibraryMetadataColumns.Keys.Cast<SPField>().Where(delegate (SPField mappedColumn)
                                {
                                    return string.Equals(mappedColumn.Title, field.Title, StringComparison.InvariantCultureIgnoreCase);
                                });


                                if (fieldsToBeMapped != null && fieldsToBeMapped.Count() > 0)
                                {
                                    _sourceLibraryMetadataColumns.Remove(fieldsToBeMapped.First());
                                }
                            }
                        }
                        else
                        {
                            // Without override, the field keeps its existing value, so the
                            // external association is dropped.
                            this._copyExternalSourceAssociatedFields.Remove(field);
                        }

                        // This return exits the whole method, not just the current iteration.
                        return;
                    }
                }
                catch (Exception exc)
                {
                    // A failure on one field is logged, and the loop moves on to the next
                    // candidate field.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationTelemetry.DocumentMigrationProduct, LogConstants.ErrorTaskMethodFailed, new object[] { Constants.AddExternalColumnToListMethodName, exc.Message });
                }
            }
        }
        /// <summary>
        /// Associate the fields in the destination list which is associated with the fields of the external source.
        /// </summary>
        /// <param name="columns">The columns of the external Source.</param>
        private void AssociateExternalSourceFields(List<DataColumn> columns)
        {
            if (columns != null)
            {
                // The column mapping Template is Selected.
                if (this._destinationList != null && !_isTaskValidationRun && this._columnMappingSettings != null && this._taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                {
                    // Template columns are joined to the external columns by name without regard
                    // to case, for example "Author" matches "AUTHOR". Only built-in column types
                    // take part.
                    foreach (var mappingPair in from targetColumn in this._columnMappingSettings.ColumnMapping.columns
                                                join DataColumn column in columns
                                                on targetColumn.Source.ToUpperInvariant() equals column.ColumnName.ToUpperInvariant()
                                                where string.Equals(targetColumn.type, Constants.ColumnTypeBuiltIn, StringComparison.InvariantCultureIgnoreCase)
                                                select new { column, targetColumn })
                    {
                        IEnumerable<SPField> fieldsToBeMapped;

                        if (_taskSettings.Lookup.UseInternalNameForMapping)
                        {
                            fieldsToBeMapped = this._destinationList.Fields.Cast<SPField>().Where(field => string.Equals(field.InternalName, mappingPair.targetColumn.Target, StringComparison.InvariantCultureIgnoreCase));
                        }
                        else
                        {
                            fieldsToBeMapped = this._destinationList.Fields.Cast<SPField>().Where(field => string.Equals(field.Title, mappingPair.targetColumn.Target, StringComparison.InvariantCultureIgnoreCase));
                        }
                        this.AddExternalColumnToList(fieldsToBeMapped, mappingPair.column);
                    }
                }
            }
        }
        /// <summary>
        /// Associates the choice fields associated with the destinationlist fields.
        /// </summary>
        /// <param name="field"></param>
        private void AssociateDestinationListChoiceFields(SPField field)
        {
            try
            {
                // Add into _destinationListChoiceUpdateFields Dictionary
                if (!this._destinationListChoiceUpdateFields.ContainsKey(field))
                {
                    if (field.FieldType == Constants.FieldInternalTypeChoice || field.FieldType == Constants.FieldInternalTypeMultiChoice)
                    {
                        // The choices are copied into a separate collection, so later changes to
                        // this collection do not touch the field's own Choices.
                        string[] choices = new string[field.Choices.Count];
                        field.Choices.CopyTo(choices, 0);
                        StringCollection choiceCollection = new StringCollection();
                        choiceCollection.AddRange(choices);
                        _destinationListChoiceUpdateFields.Add(field, choiceCollection);
                        choices = null;
                    }
                }
                else
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationTelemetry.DocumentMigrationProduct, LogConstants.ErrorTaskFieldRepeated, field.Title + Constants.ExportFieldValidation2);
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationTelemetry.DocumentMigrationProduct, LogConstants.ErrorTaskFieldRepeated, exc.Message);
            }
        }
        /// <summary>
        /// Returns true if the given field is one of the default source fields.
        /// </summary>
        /// <param name="fieldDisplayName"></param>
        /// <returns></returns>
        private bool IsDefaultSourceField(string fieldDisplayName)
        {
            // The parameter is compared against internal-name constants, ignoring case, even
            // though it is named as a display name.
            if (string.Equals(fieldDisplayName, Constants.FieldInternalNameTitle, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            if (string.Equals(fieldDisplayName, Constants.FieldInternalNameBody, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            if (string.Equals(fieldDisplayName, Constants.FieldInternalNameExpires, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            if (string.Equals(fieldDisplayName, Constants.FieldInternalNameDescription, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }

            return false;
        }
        /// <summary>
        /// Returns true if the field is used in the mapping.
        /// </summary>
        /// <param name="sourceField"></param>
        /// <returns></returns>
        private bool IsFieldUsedInMapping(SPField sourceField)
        {
            IEnumerable<MappingColumns> mappedSourceFields = null;
            if (this._taskSettings.Lookup.UseInternalNameForMapping)
            {
                // Only columns of the mapped type count. The source field is matched by internal
                // name or by title, following the same setting used everywhere else.
                mappedSourceFields = this._columnMappingSettings.ColumnMapping.columns.Where(column => string.Equals(column.Source, sourceField.InternalName, StringComparison.InvariantCultureIgnoreCase) && column.type.Equals(Constants.ColumnTypeMapped, StringComparison.InvariantCultureIgnoreCase));
            }
            else mappedSourceFields = this._columnMappingSettings.ColumnMapping.columns.Where(column => string.Equals(column.Source, sourceField.Title, StringComparison.InvariantCultureIgnoreCase) && column.type.Equals(Constants.ColumnTypeMapped, StringComparison.InvariantCultureIgnoreCase));

            if (mappedSourceFields.Any())
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Identifies and associates the default fields of the source list.
        /// </summary>
        private void AssociateSourceListDefaultFields()
        {
            try
            {
                // Associate the Title Field. It is mandatory
                SPField titleField = null;
                SPField descriptionField = null;
                SPField associatedDescriptionField = null;
                SPField associatedTitleField = null;
                SPField bodyField = null;
                SPField associatedBodyField = null;
                SPField expiresField = null;
                SPField associatedExpiresField = null;
                SPField eventStartDateField = null;
                SPField eventEndDateField = null;
                SPField associatedStartDateField = null;
                SPField associatedEndDateField = null;

                // The Body field is looked up only when the source is SharePoint 2007.
                if (this._sourceList.Web.DocLibraryProvider.VersionFamilyType == SPVersionFamily.SharePoint2007)
                {
                    // Associate the field "Body"
                    bodyField = this._sourceList.Fields.Find(Constants.FieldInternalNameBody);
                }

                // Description is looked up only for event-type sources that have the recycle bin
                // disabled.
                if (this._sourceList.RecycleBinEnabled == false && this._sourceList.BaseTemplateType == DMSListType.DMSEvent)
                {
                    // Associate the field "Description"
                    descriptionField = this._sourceList.Fields.Find(Constants.FieldInternalNameDescription);
                }

                titleField = this._sourceList.Fields.Find(Constants.FieldInternalNameTitle);
                if (this._sourceList.BaseTemplateType == DMSListType.DMSNewsPost)
                {
                    // Associate the field "Expires"
                    expiresField = this._sourceList.Fields.Find(Constants.FieldInternalNameExpires);
                }
                if (this._sourceList.BaseTemplateType == DMSListType.Events)
                {
                    // Associate the field "EventStartDate"
                    eventStartDateField = this._sourceList.Fields.Find(Constants.FieldInternalNameEventStartDate);

                    // Associate the field "EventEndDate"
                    eventEndDateField = this._sourceList.Fields.Find(Constants.FieldInternalNameEventEndDate);
                }
                // The source field is first recorded with a null destination. That way it counts
                // as associated even when no destination field is found, and a later pass does not
                // add it again.
                if (titleField != null && !this._sourceListAssociatedFields.ContainsKey(titleField))
                {
                    this._sourceListAssociatedFields.Add(titleField, null);
                    // The destination list can be null
                    if (this._destinationList != null && !_isTaskValidationRun)
                    {
                        // destinationList has value so check if the field exist. If exist associate the field else leave it empty.
                        associatedTitleField = this.GetAssociatableField(titleField, ListDetailsCache.ColumnType.Title);
                    }
                }

                // A destination field that is already queued under its title is not bound a second
                // time. This prevents two source fields from writing into one destination field.
                if (associatedTitleField != null && !this._destinationListUpdateFields.ContainsKey(associatedTitleField.Title))
                {
                    this._sourceListAssociatedFields[titleField] = associatedTitleField;
                    // This is keyed by the source title, while the guard above checks the
                    // destination title. The two can differ when the destination field has been
                    // renamed.
                    this._destinationListUpdateFields[titleField.Title] = associatedTitleField;
                    // Mapping field setting not required for default fields.
                    this._sourceLibraryMetadataColumns[associatedTitleField] = new LibraryMetadataColumn(titleField.Title, titleField.InternalName, true);
                    // If the data type is Choice or MultiChoice then associate the choice fields.
                    this.AssociateDestinationListChoiceFields(associatedTitleField);

                    // Associate the caching fields.
                    this.AssociateDestinationListCachingFields(associatedTitleField);
                }

                if (descriptionField != null && !this._sourceListAssociatedFields.ContainsKey(descriptionField))
                {
                    this._sourceListAssociatedFields.Add(descriptionField, null);
                    // The destination list can be null
                    if (this._destinationList != null && !_isTaskValidationRun)
                    {
                        // destinationList has value so check if the field exist. If exist associate the field else leave it empty.
                        associatedDescriptionField = this.GetAssociatableField(descriptionField, ListDetailsCache.ColumnType.Ordinary);
                    }
                }

                if (associatedDescriptionField != null && !this._destinationListUpdateFields.ContainsKey(associatedDescriptionField.Title))
                {
                    this._sourceListAssociatedFields[descriptionField] = associatedDescriptionField;
                    this._destinationListUpdateFields[descriptionField.Title] = associatedDescriptionField;
                    // Mapping field setting not required for default fields.
                    this._sourceLibraryMetadataColumns[associatedDescriptionField] = new LibraryMetadataColumn(descriptionField.Title, descriptionField.InternalName, true);
                    // If the data type is Choice or MultiChoice then associate the choice fields.
                    this.AssociateDestinationListChoiceFields(associatedDescriptionField);

                    // Associate the caching fields.
                    this.AssociateDestinationListCachingFields(associatedDescriptionField);
                }
                if (bodyField != null && !this._sourceListAssociatedFields.ContainsKey(bodyField))
                {
                    this._sourceListAssociatedFields.Add(bodyField, null);
                    // The destination list can be null
                    if (this._destinationList != null && !_isTaskValidationRun)
                    {
                        // destinationList has value so check if the field exist. If exist associate the field else leave it empty.
                        associatedBodyField = this.GetAssociatableField(bodyField, ListDetailsCache.ColumnType.Body);
                    }
                }

                if (associatedBodyField != null && !this._destinationListUpdateFields.ContainsKey(associatedBodyField.Title))
                {
                    this._sourceListAssociatedFields[bodyField] = associatedBodyField;
                    this._destinationListUpdateFields[bodyField.Title] = associatedBodyField;
                    // Mapping field setting not required for default fields.
                    this._sourceLibraryMetadataColumns[associatedBodyField] = new LibraryMetadataColumn(associatedBodyField.Title, associatedBodyField.InternalName, true);
                    // If the data type is Choice or MultiChoice then associate the choice fields.
                    this.AssociateDestinationListChoiceFields(associatedBodyField);

                    // Associate the caching fields.
                    this.AssociateDestinationListCachingFields(associatedBodyField);
                }
                if (expiresField != null && !this._sourceListAssociatedFields.ContainsKey(expiresField))
                {
                    this._sourceListAssociatedFields.Add(expiresField, null);
                    // The destination list can be null
                    if (this._destinationList != null && !_isTaskValidationRun)
                    {
                        // destinationList has value so check if the field exist. If exist associate the field else leave it empty.
                        associatedExpiresField = this.GetAssociatableField(expiresField, ListDetailsCache.ColumnType.Expires);
                    }
                }

                if (associatedExpiresField != null && !this._destinationListUpdateFields.ContainsKey(associatedExpiresField.Title))
                {
                    this._sourceListAssociatedFields[expiresField] = associatedExpiresField;
                    this._destinationListUpdateFields[expiresField.Title] = associatedExpiresField;
                    // Mapping field setting not required for default fields.
                    this._sourceLibraryMetadataColumns[associatedExpiresField] = new LibraryMetadataColumn(associatedExpiresField.Title, associatedExpiresField.InternalName, true);
                    // If the data type is Choice or MultiChoice then associate the choice fields.
                    this.AssociateDestinationListChoiceFields(associatedExpiresField);

                    // Associate the caching fields.
                    this.AssociateDestinationListCachingFields(associatedExpiresField);
                }
                if (eventStartDateField != null && !this._sourceListAssociatedFields.ContainsKey(eventStartDateField))
                {
                    this._sourceListAssociatedFields.Add(eventStartDateField, null);
                    // The destination list can be null
                    if (this._destinationList != null && !_isTaskValidationRun)
                    {
                        // destinationList has value so check if the field exist. If exist associate the field else leave it empty.
                        associatedStartDateField = this.GetAssociatableField(eventStartDateField, ListDetailsCache.ColumnType.StartDate);
                    }
                }

                if (associatedStartDateField != null && !this._destinationListUpdateFields.ContainsKey(associatedStartDateField.Title))
                {
                    this._sourceListAssociatedFields[eventStartDateField] = associatedStartDateField;
                    this._destinationListUpdateFields[eventStartDateField.Title] = associatedStartDateField;
                    // Mapping field setting not required for default fields.
                    this._sourceLibraryMetadataColumns[associatedStartDateField] = new LibraryMetadataColumn(associatedStartDateField.Title, associatedStartDateField.InternalName, true);
                    // If the data type is Choice or MultiChoice then associate the choice fields.
                    this.AssociateDestinationListChoiceFields(associatedStartDateField);

                    // Associate the caching fields.
                    this.AssociateDestinationListCachingFields(associatedStartDateField);
                }
                if (eventEndDateField != null && !this._sourceListAssociatedFields.ContainsKey(eventEndDateField))
                {
                    this._sourceListAssociatedFields.Add(eventEndDateField, null);
                    // The destination list can be null
                    if (this._destinationList != null && !_isTaskValidationRun)
                    {
                        // destinationList has value so check if the field exist. If exist associate the field else leave it empty.
                        associatedEndDateField = this.GetAssociatableField(eventEndDateField, ListDetailsCache.ColumnType.EndDate);
                    }
                }

                if (associatedEndDateField != null && !this._destinationListUpdateFields.ContainsKey(associatedEndDateField.Title))
                {
                    this._sourceListAssociatedFields[eventEndDateField] = associatedEndDateField;
                    this._destinationListUpdateFields[eventEndDateField.Title] = associatedEndDateField;
                    // Mapping field setting not required for default fields.
                    this._sourceLibraryMetadataColumns[associatedEndDateField] = new LibraryMetadataColumn(associatedEndDateField.Title, associatedEndDateField.InternalName, true);
                    // If the data type is Choice or MultiChoice then associate the choice fields.
                    this.AssociateDestinationListChoiceFields(associatedEndDateField);

                    // Associate the caching fields.
                    this.AssociateDestinationListCachingFields(associatedEndDateField);
                }
            }
            catch (Exception exc)
            {
                // Any failure here is logged and swallowed. Default fields already associated
                // before the failure stay in place.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MigrationTelemetry.DocumentMigrationProduct, LogConstants.ErrorTaskIdentifyDefaultFields, exc.Message);
            }
        }

        #endregion
    }
    #endregion
}
