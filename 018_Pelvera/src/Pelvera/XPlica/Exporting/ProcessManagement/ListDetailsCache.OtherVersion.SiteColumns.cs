/*
 * Works out which destination field a source list column should map to, and creates a matching
 * site column when the destination site has none. GetAssociatableField tries several sources in
 * turn: the user's column-mapping template, the fixed start and end date fields, list fields with
 * matching names, and, for taxonomy columns, the destination site's fields. It records site-level
 * matches in _siteColumnsList and passes each outcome to AddDestinationColumnToList.
 * CreateSiteColumn builds a schema through a TaskRunnerSiteSchemaGenerator kept in
 * _sitefieldstoCreate and reports progress through _taskRunnerCore. It then pushes that schema
 * either through the site's field collection or through _x64Updater, depending on the site's
 * VersionFamily. UnmountLocalCaching removes local caching from the fields gathered in two shared
 * collections and then discards both collections.
 */
using System;
using System.Collections.Generic;
using Pelvera.XPlica.Exporting.Model;
using Microsoft.SharePoint.Client;
using Pelvera.XPlica.Exporting.CSOM;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.XPlicaListManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.SharePoint.Remoting;
using System.Linq;
using Pelvera.Windows.Application.Logging;
using System.Xml.Linq;
using Pelvera.XPlica.Exporting.XPlicaObjects;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// Caches the details of the list/library.
    /// </summary>
    internal partial class ListDetailsCache : IDisposable
    {
        #region Private Methods


        /// <summary>
        /// Finds the associatable field of the source from the mapping.
        /// </summary>
        /// <param name="sourceField">Source Field</param>
        /// <param name="columnType">Column Type</param>
        /// <returns>field associated with the mapping.</returns>
        private XPlicaListManagement.Metadata GetAssociatableField(XPlicaListManagement.Metadata sourceField, ColumnType columnType)
        {            
            // Returns the matched destination list field, or null in these cases: the match is
            // kept at site level in _siteColumnsList, nothing matches, or sourceField or
            // _destinationList is null. Apart from the early return for publishing site fields,
            // each path calls AddDestinationColumnToList at least once. That call happens either
            // inside the mapping loop or once at the end with whatever destinationField holds.
            Metadata destinationField = null;
            // Set when the mapping-template pass has already registered the source column, so the
            // closing AddDestinationColumnToList call is skipped.
            var columnAdded = false;
            if (sourceField != null && _destinationList != null)
            {
                // The template pass runs only when mapping settings are loaded and the template
                // name is not empty.
                if (_columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                {
                    IEnumerable<MappingColumns> mappingItems = null;
                    // Rows are filtered to the to-site column type and matched case-insensitively
                    // on either the source's internal name or its display name, chosen by
                    // UseInternalNameForMapping. The same flag decides whether the destination
                    // side below is compared by InternalName or by Title.
                    if (_taskSettings.Lookup.UseInternalNameForMapping)
                    {
                        mappingItems = _columnMappingSettings.ColumnMapping.columns.Where(targetColumn=>targetColumn.type == Variable.TO_SITE.columntype && string.Equals(targetColumn.Source, sourceField.InternalName, StringComparison.InvariantCultureIgnoreCase));
                    }
                    else
                    {
                        mappingItems = _columnMappingSettings.ColumnMapping.columns.Where(targetColumn=>targetColumn.type == Variable.TO_SITE.columntype && string.Equals(targetColumn.Source, sourceField.DisplayName, StringComparison.InvariantCultureIgnoreCase));
                    }

                    // Once a list field has matched, destinationField is not reset between mapping
                    // rows, so later rows skip the site-field fallback. The site fallback clears
                    // it itself, so the next row is tried afresh.
                    foreach (MappingColumns mappingColumn in mappingItems)
                    {
                        // The scan does not stop at the first hit. Every list field whose name
                        // equals the Destination value is registered, and destinationField ends as
                        // the last such field.
                        foreach (Metadata metadata in _destinationList.Fields)
                        {
                            if (_taskSettings.Lookup.UseInternalNameForMapping)
                            {
                                if (string.Compare(metadata.InternalName, mappingColumn.Destination, StringComparison.InvariantCultureIgnoreCase) == 0)
                                {
                                    destinationField = metadata;
                                    AddDestinationColumnToList(sourceField, destinationField, columnType);
                                    columnAdded = true;
                                }
                            }
                            else
                            {
                                if (string.Compare(metadata.Title, mappingColumn.Destination, StringComparison.InvariantCultureIgnoreCase) == 0)
                                {
                                    destinationField = metadata;
                                    AddDestinationColumnToList(sourceField, destinationField, columnType);
                                    columnAdded = true;
                                }
                            }
                        }
                        // If the mapping field not found in the user selected list/library columns.
                        if (destinationField == null)
                        {
                            // Find the associated field from site.              
                            var availablefields = _destinationList.Site.Fields.Cast<Metadata>().Where(siteField => string.Equals(siteField.DisplayName, mappingColumn.Destination, StringComparison.InvariantCultureIgnoreCase));
                            // A site field with the mapped display name is never returned as the
                            // list destination. It is recorded in _siteColumnsList only when the
                            // source has no entry yet and both ColumnDataType strings match
                            // ignoring case. The list registration is made with a null destination
                            // either way.
                            if (availablefields != null && availablefields.Any())
                            {
                                destinationField = availablefields.First();
                                if (destinationField != null)
                                {
                                    // checking whether column datatype is equal
                                    if (!_siteColumnsList.ContainsKey(sourceField) && string.Equals(sourceField.ColumnDataType, destinationField.ColumnDataType, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        _siteColumnsList.Add(sourceField, destinationField);
                                    }
                                    AddDestinationColumnToList(sourceField, null, columnType);
                                    columnAdded = true;
                                }
                                // Cleared so the site match is not returned and does not block the
                                // site lookup for the next mapping row; it also lets the fallbacks
                                // further down run.
                                destinationField = null;
                            }
                            else
                            {
                                // No list or site field carries the mapped name, so the column is
                                // registered with no destination.
                                AddDestinationColumnToList(sourceField, null, columnType);
                                columnAdded = true;
                            }
                        }
                    }
                }
                // Start and end date columns take the fixed destination fields, overwriting any
                // result of the template pass. If that lookup yields null, the name scan below
                // still runs.
                if (columnType == ColumnType.StartDate)
                {
                    destinationField = _destinationList.Fields[GlobalVariables.START_DATE];
                }
                else if (columnType == ColumnType.EndDate)
                {
                    destinationField = _destinationList.Fields[GlobalVariables.END_DATE];
                }

                // First match wins. A list field qualifies in one of two ways. It may share the
                // source's internal name and be a discussion-board, community or data-connection
                // field. Or it may be a metadata field whose Title and ColumnDataType both equal
                // the source's, ignoring case. Because && binds tighter than ||, the data-type
                // check applies only to the second way.
                if (destinationField == null)
                {
                    foreach (Metadata metadata in _destinationList.Fields)
                    {
                        if ((sourceField.InternalName == metadata.InternalName && (IsDiscussionBoardField(metadata) || IsCommunityField(metadata) || IsDataConnectionField(metadata))) || (metadata.IsMetadataField == true && string.Compare(metadata.Title, sourceField.Title, true, System.Globalization.CultureInfo.InvariantCulture) == 0) && (string.Compare(metadata.ColumnDataType, sourceField.ColumnDataType, true, System.Globalization.CultureInfo.InvariantCulture) == 0))
                        {
                            // Skips one pairing: when the list and the source both report
                            // VersionId 301, a source shown as the enhanced people-or-group column
                            // must not bind to the plain people-or-group field. In that case the
                            // scan moves on to later fields.
                            var isSmallFormattedPeople = _destinationList.VersionId == 301 && sourceField.GetClientSettings().VersionId == 301 && string.Equals(sourceField.DisplayName, GlobalVariables.PEOPLE_OR_GROUP_ENHANCED, StringComparison.InvariantCultureIgnoreCase) && string.Equals(metadata.InternalName, GlobalVariables.PEOPLE_OR_GROUP, StringComparison.InvariantCultureIgnoreCase);
                            if (!isSmallFormattedPeople)
                            {
                                destinationField = metadata;                                
                                break;
                            }
                        }
                    }
                }
                // Taxonomy columns with no list match are resolved against the destination site's
                // fields. Whatever is found goes into _siteColumnsList, and destinationField is
                // cleared at the end, so this branch always makes the method return null.
                if (sourceField.IsTaxonomyField() && destinationField == null)
                {
                    // Candidates exclude fields whose IsPublishingField() equals
                    // IS_PUBLISHING_FIELD and must share the source's display name. With several
                    // candidates, the first tie-breaker is the same internal name. Failing that, a
                    // unique candidate whose IsPublishingField() value equals the source's wins.
                    // Failing that, a unique candidate marked VALID_FIELD or with no value wins.
                    // Otherwise a new site column is created.
                    var fields= _destinationList.Site.Fields.Cast<Metadata>().Where(field => !string.Equals(field.IsPublishingField(), GlobalVariables.IS_PUBLISHING_FIELD, StringComparison.InvariantCultureIgnoreCase) && string.Equals(sourceField.DisplayName, field.DisplayName, StringComparison.InvariantCultureIgnoreCase));
                    if (fields!=null)
                    {
                        if (fields.Count() > 1)
                        {
                            var internalF = fields.Where(field => !string.Equals(field.IsPublishingField(), GlobalVariables.IS_PUBLISHING_FIELD, StringComparison.InvariantCultureIgnoreCase) && string.Equals(sourceField.DisplayName, field.DisplayName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(sourceField.InternalName, field.InternalName, StringComparison.InvariantCultureIgnoreCase));
                            if (internalF != null && internalF.Count() > 0)
                            {
                                destinationField = internalF.First();
                            }
                            else
                            {
                                var exactInternalF = fields.Where(field => !string.Equals(field.IsPublishingField(), GlobalVariables.IS_PUBLISHING_FIELD, StringComparison.InvariantCultureIgnoreCase) && string.Equals(sourceField.DisplayName, field.DisplayName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(sourceField.IsPublishingField(), field.IsPublishingField(), StringComparison.InvariantCultureIgnoreCase));
                                if (exactInternalF != null && exactInternalF.Count() == 1)
                                {
                                    destinationField = exactInternalF.First();
                                }
                                else
                                {
                                    var validFields = fields.Where(field => !string.Equals(field.IsPublishingField(), GlobalVariables.IS_PUBLISHING_FIELD, StringComparison.InvariantCultureIgnoreCase) && string.Equals(sourceField.DisplayName, field.DisplayName, StringComparison.InvariantCultureIgnoreCase) && (string.Equals(field.IsPublishingField(), GlobalVariables.VALID_FIELD, StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(field.IsPublishingField())));
                                    if (validFields != null && validFields.Count() == 1)
                                    {
                                        destinationField = validFields.First();
                                    }
                                    else
                                    {
                                        // More than one candidate is still left, so a site column
                                        // is built from the source definition instead.
                                        // CreateSiteColumn can return null here.
                                        destinationField = CreateSiteColumn(sourceField);
                                    }
                                }
                                
                                
                            }
                        }
                        else if (fields.Count() == 1)
                        {
                            // A single same-named candidate is taken without comparing internal
                            // names.
                            destinationField = fields.First();
                        }
                        else
                        {
                            // No candidate with that display name exists on the site, so one is
                            // created.
                            destinationField = CreateSiteColumn(sourceField);
                        }
                    }
                    // Fallback when creation returned null: match a non-publishing site field by
                    // internal name instead of by display name.
                    if (destinationField == null)
                    {
                         var siteFields = _destinationList.Site.Fields.Cast<Metadata>().Where(field => !string.Equals(field.IsPublishingField(), GlobalVariables.IS_PUBLISHING_FIELD, StringComparison.InvariantCultureIgnoreCase) && string.Equals(sourceField.InternalName, field.InternalName, StringComparison.InvariantCultureIgnoreCase));
                        if (siteFields != null && siteFields.Count() > 0)
                        {
                            destinationField = siteFields.First();
                        }
                    }

                    // Last resort: match any site field by internal name, publishing fields
                    // included; a publishing match ends the method with null.
                    if (destinationField == null)
                    {
                        // Columns with the HIDDENNOTE or TEMPHIDDENNOTE data type are registered
                        // here with a null destination before the site lookup.
                        if (sourceField.ColumnDataType.Equals(GlobalVariables.HIDDENNOTE, StringComparison.InvariantCultureIgnoreCase) || sourceField.ColumnDataType.Equals(GlobalVariables.TEMPHIDDENNOTE, StringComparison.InvariantCultureIgnoreCase))
                        {
                            AddDestinationColumnToList(sourceField, destinationField, columnType);
                        }

                        var availablefields = _destinationList.Site.Fields.Cast<Metadata>().Where(field => string.Equals(sourceField.InternalName, field.InternalName, StringComparison.InvariantCultureIgnoreCase));
                        if (availablefields != null && availablefields.Count() > 0)
                        {
                            destinationField = availablefields.First();
                        }

                        if (destinationField != null && string.Equals(destinationField.IsPublishingField(), GlobalVariables.IS_PUBLISHING_FIELD, StringComparison.InvariantCultureIgnoreCase))
                        {
                            // A publishing site field is left unmapped. Returning here skips both
                            // the _siteColumnsList bookkeeping and the closing
                            // AddDestinationColumnToList call.
                            return null;
                        }
                        // _siteColumnsList is keyed by source field, so each source is recorded at
                        // most once. A later match for a source already recorded is only logged,
                        // with both fields' titles and internal names. A data-type mismatch
                        // records nothing.
                        if (!_siteColumnsList.ContainsKey(sourceField))
                        {
                            // checking whether column datatype is equal
                            if (destinationField != null && string.Equals(sourceField.ColumnDataType, destinationField.ColumnDataType, StringComparison.InvariantCultureIgnoreCase))
                            {
                                _siteColumnsList.Add(sourceField, destinationField);
                            }
                        }
                        else if (destinationField != null)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME,
                              ListDetailsCache_InformationMessage1,
                              new object[] { ListDetailsCache_DataContent_1,
                              sourceField.Title,
                              sourceField.InternalName,
                              destinationField.Title,
                              destinationField.InternalName });
                        }
                    }
                    else
                    {
                        // The same rule applies to a field found by the display-name steps: the
                        // first recorded match per source wins, and later ones are only logged.
                        if (!_siteColumnsList.ContainsKey(sourceField))
                        {
                            // checking whether column datatype is equal
                            if (string.Equals(sourceField.ColumnDataType, destinationField.ColumnDataType, StringComparison.InvariantCultureIgnoreCase))
                            {
                                _siteColumnsList.Add(sourceField, destinationField);
                            }
                        }
                        else
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME,
                              ListDetailsCache_InformationMessage1,
                              new object[] { ListDetailsCache_DataContent_1,
                              sourceField.Title,
                              sourceField.InternalName,
                              destinationField.Title,
                              destinationField.InternalName });
                        }
                    }
                    // Site-level matches live only in _siteColumnsList. Clearing here makes the
                    // return value null and lets the closing registration carry null.
                    destinationField = null;
                }
            }
            // Reached with columnAdded false when the template pass registered nothing. That
            // includes a null sourceField or a missing _destinationList, in which case the
            // destination passed is null.
            if (columnAdded == false)
            {
                AddDestinationColumnToList(sourceField, destinationField, columnType);
            }
            return destinationField;
        }

        /// <summary>
        /// Creates site column.
        /// </summary>
        /// <param name="field">Source field</param>
        /// <returns>Destination field</returns>
        private Metadata CreateSiteColumn(Metadata field)
        {
            // Returns the new site field, read back by the source's internal name. It returns null
            // for hidden taxonomy note fields and publishing fields, when schema creation reports
            // problems, and when an exception is caught below. The field is assigned only as the
            // last step of a successful push, so a caught exception also leaves it null.
            Metadata destinationField = null;
            // Create the schema and set the Xml file.
            try
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, GlobalVariables.METHOD_START, ListDetailsCache_PropertyInformation);
                XElement fieldCollectionSchema = null;
                List<PropertyInformation> siteTermsetMetadata = null;
                // A generator is built when the x64 updater can update system metadata or when
                // VersionFamily is above 1. Term set information is fetched only when
                // VersionFamily is above 2. Otherwise _sitefieldstoCreate keeps whatever an
                // earlier call stored there, which may be null.
                if (_x64Updater != null && _x64Updater.CanUpdateSystemMetadata)
                {
                    if ((int)_destinationList.Site.Settings.VersionFamily > 2)
                    {                        
                        siteTermsetMetadata = _taskRunnerCore.GetTermSetInformation(_destinationList.Site);
                    }
                    _sitefieldstoCreate = new TaskRunnerSiteSchemaGenerator(_sourceList.Site, _destinationList.Site, null, siteTermsetMetadata);
                }
                else if ((int)_destinationList.Site.Settings.VersionFamily > 1)
                {  
                    if ((int)_destinationList.Site.Settings.VersionFamily > 2)
                    {   
                        siteTermsetMetadata = _taskRunnerCore.GetTermSetInformation(_destinationList.Site);
                    }
                    _sitefieldstoCreate = new TaskRunnerSiteSchemaGenerator(_sourceList.Site, _destinationList.Site, null, siteTermsetMetadata);
                }

                if ((_sitefieldstoCreate != null))
                {
                    // Fields listed in _taxonomyHiddenNoteFields and publishing fields are not
                    // added to the schema; the method returns null for them.
                    if (_taxonomyHiddenNoteFields.Contains(field))
                    {                        
                        return destinationField;
                    }
                    else if (string.Equals(field.IsPublishingField(), GlobalVariables.IS_PUBLISHING_FIELD, StringComparison.InvariantCultureIgnoreCase))
                    {                        
                        return destinationField;
                    }

                    string fieldError = string.Empty;
                    // Called before AddSiteFieldSchema adds the field. If adding fails, fieldError
                    // receives the generator's reason.
                    GetSiteColumnCreationOptions(field);
                    if (_sitefieldstoCreate.AddSiteFieldSchema(field, ref fieldError))
                    {
                        // Both success and failure of AddSiteFieldSchema report ActionResult 0;
                        // only a missing generator reports -1.
                        _taskRunnerCore.Actionstatus = GlobalVariables.SUCCESS + field.DisplayName + GlobalVariables.CREATE_COLUMN;
                        _taskRunnerCore.ActionRemarks = string.Empty;
                        _taskRunnerCore.ActionResult = 0;
                        _taskRunnerCore.TrackImportProcess();
                    }
                    else
                    {
                        _taskRunnerCore.ActionResult = 0;
                        _taskRunnerCore.Actionstatus = GlobalVariables.MESSAGELOG_MATCH_COLUMN + field.DisplayName + GlobalVariables.MESSAGELOG_IN_SITE;
                        _taskRunnerCore.ActionRemarks = fieldError;
                        fieldError = GlobalVariables.MATCH_COLUMN_TYPE + field.DisplayName + GlobalVariables.MESSAGELOG_IN_SITE_REMARKS + fieldError;
                        // Failure text builds up in _fieldErrorDescription across calls. Outside
                        // site migration, the flag that gates the schema push below is set, so the
                        // schema collected so far is still applied. During site migration the flag
                        // keeps its earlier value.
                        _fieldErrorDescription = AppendActionString(_fieldErrorDescription, fieldError);
                        if (_isSiteMigration == false)
                        {
                            _canProceedMigration = true;
                        }
                        _taskRunnerCore.TrackImportProcess();
                    }
                }
                else
                {
                    // Without a generator nothing can be created. The remark names the 64-bit
                    // update failure only when VersionFamily is 1 and the x64 updater is missing
                    // or cannot update system metadata.
                    _taskRunnerCore.ActionResult = -1;
                    _taskRunnerCore.Actionstatus = GlobalVariables.PROBLEM_CREATING_SCHEMA;
                    if ((int)_destinationList.Site.Settings.VersionFamily == 1)
                    {
                        if (_x64Updater == null || !_x64Updater.CanUpdateSystemMetadata)
                        {
                            _taskRunnerCore.ActionRemarks = GlobalVariables.CONTENT_TYPE_UPDATE_FAILURE_64BIT;
                        }
                        else
                        {
                            _taskRunnerCore.ActionRemarks = string.Empty;
                        }
                    }
                    else
                    {
                        _taskRunnerCore.ActionRemarks = string.Empty;
                    }
                    _canProceedMigration = true;
                    _taskRunnerCore.TrackImportProcess();
                }
                // The schema is pushed only when a generator exists, it holds a
                // FieldCollectionSchema, and _canProceedMigration is true. That flag is shared
                // state that the success path above does not set, so earlier calls affect whether
                // a push happens.
                if ((_sitefieldstoCreate != null) && (_sitefieldstoCreate.FieldCollectionSchema != null) && (_canProceedMigration))
                {
                    fieldCollectionSchema = _sitefieldstoCreate.FieldCollectionSchema;

                    //introduce the schemas only, it contains atleast one field
                    if (fieldCollectionSchema.Elements().Count() > 0)
                    {
                        // Sites with VersionFamily above 1 take the schema through their own field
                        // collection; the others go through the x64 updater. In both branches any
                        // reported messages are joined and logged. The new field is read back only
                        // after Site.Update, and only when no message was reported.
                        if ((int)_destinationList.Site.Settings.VersionFamily > 1)
                        {
                            var newFieldsErrors = _destinationList.Site.Fields.CreateSchema(_sitefieldstoCreate.GenerateSOMSchema(fieldCollectionSchema).ToList(), _destinationList.Site, Guid.Empty);
                            if (newFieldsErrors != null && newFieldsErrors.Count() > 0)
                            {
                                string newFieldsErrorMessage = string.Empty;
                                foreach (string error in newFieldsErrors)
                                {
                                    newFieldsErrorMessage += error;
                                }
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, ListDetailsCache_InformationMessage2, new object[] { ListDetailsCache_DataContent_4, newFieldsErrorMessage });
                            }
                            else
                            {
                                _destinationList.Site.Update();
                                destinationField = _destinationList.Site.Fields[field.InternalName];
                            }
                        }
                        else
                        {
                            ColumnDetails[] createSiteColumns = ConvertXPlicaColumnDetails(_sitefieldstoCreate.GenerateSOMSchemaSite(fieldCollectionSchema));
                            if (createSiteColumns.Count() > 0)
                            {
                                var siteFieldProblems = _x64Updater.CreateSiteColumn(createSiteColumns);
                                if (siteFieldProblems != null && siteFieldProblems.Count() > 0)
                                {
                                    string siteFieldProblem = string.Empty;
                                    foreach (string problem in siteFieldProblems)
                                    {
                                        siteFieldProblem += problem;
                                    }
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, GlobalVariables.METHOD_START, new object[] { ListDetailsCache_DataContent_4, siteFieldProblem });
                                }
                                else
                                {
                                    _destinationList.Site.Update();
                                    destinationField = _destinationList.Site.Fields[field.InternalName];
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Any exception is logged by its message only and not rethrown, so callers see
                // null rather than a failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, GlobalVariables.METHOD_START, exception.Message);
            }
            return destinationField;
        }
        #endregion

        /// <summary>
        /// Gets the system date update verification text.
        /// </summary>
        public string VerifySystemDateUpdate
        {
            get { return ListDetailsCache_VerifySystemDateUpdate; }
        }

        /// <summary>
        /// Releases the resources.
        /// </summary>
        private void UnmountLocalCaching()
        {
            // Each collection is handled on its own. A failure on one field is logged and the loop
            // continues, and a failure of the enumeration itself goes to the outer catch. The
            // finally block clears and nulls the collection, so calling this again does nothing.
            if (_localLookupCachingFields != null)
            {
                try
                {
                    foreach (Metadata field in _localLookupCachingFields)
                    {
                        // Set before Title is read, so the error entry still has a value, empty,
                        // if reading Title throws.
                        var fieldName = string.Empty;
                        try
                        {
                            fieldName = field.Title;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, ListDetailsCache_InformationMessage3, new object[] { fieldName, ListDetailsCache_DataContent_5 });
                            // Log entries bracket the removal, so a start entry without a matching
                            // success entry shows which field failed.
                            field.RemoveLocalCaching();
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, ListDetailsCache_InformationMessage3, new object[] { fieldName, StringConstants.SUCCESSFUL_MESSAGE });
                        }
                        catch (Exception exception)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, ListDetailsCache_InformationMessage3, new object[] { ListDetailsCache_DataContent_6, fieldName, exception.Message });
                        }
                    }
                }
                catch (Exception exception)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, ListDetailsCache_InformationMessage3, exception.Message);
                }
                finally
                {
                    _localLookupCachingFields.Clear();
                    _localLookupCachingFields = null;
                }
            }
            // Reference-caching fields get the same handling, logged under their own message key.
            if (_localreferenceCachingFields != null)
            {
                try
                {
                    foreach (Metadata field in _localreferenceCachingFields)
                    {
                        var fieldName = string.Empty;
                        try
                        {
                            fieldName = field.Title;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, ListDetailsCache_InformationMessage5, new object[] { fieldName, ListDetailsCache_DataContent_5 });
                            field.RemoveLocalCaching();
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, ListDetailsCache_InformationMessage5, new object[] { fieldName, StringConstants.SUCCESSFUL_MESSAGE });
                        }
                        catch (Exception exception)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, ListDetailsCache_InformationMessage5, new object[] { ListDetailsCache_DataContent_6, fieldName, exception.Message });
                        }
                    }
                }
                catch (Exception exception)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(GlobalVariables.PROJECT_NAME, ListDetailsCache_InformationMessage5, exception.Message);
                }
                finally
                {
                    _localreferenceCachingFields.Clear();
                    _localreferenceCachingFields = null;
                }
            }
        }
    }
}
