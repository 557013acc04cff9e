/*
 * Decides, field by field, how a source list column reaches the destination list: either by
 * pairing it with a destination column that already exists, or by asking the column creator to
 * build it. AddDestinationColumnToList is the central method. For an existing destination field it
 * uses the discussion board, community and data connection checks, along with the publishing and
 * system checks, to decide which pairs go into the association, update and metadata maps. For a
 * missing column it loads per-column creation options into _fieldstoCreate, applies any column
 * mapping template to the source schema, and then creates the column. When a lookup column cannot
 * be created, it migrates the lookup's target list through the shared task runner, saves and
 * restores the list and path state around that run, and tries again; failures are reported through
 * the task runner's action properties and TrackImportProcess. The remaining methods convert web
 * service detail types into local ones.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    #region "Namespaces"

    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using Pelvera.Shared.SharePointObjects;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.XPlica.Exporting.SOM;
    using Pelvera.XPlica.Exporting.XPlicaListManagement15;
    using static Pelvera.XPlica.Exporting.XPlicaListManagement15.ExportingConstants;

    #endregion

    /// <summary>
    /// This class contains the Source List details and the Destination List details
    /// for both Visual and Direct mapping
    /// </summary>
    internal partial class ListDetailsCache : IDisposable
    {
        /// <summary>
        /// Checks whether the field is a SharePoint 2010 Calculated Field
        /// </summary>
        /// <param name="field">SPField object</param>
        private bool IsCalculatedField(SPField field)
        {
            // Only SP2010 sites can yield true; on any other version the result is false whatever
            // the field.
            bool iscalculatedfield = false;
            if (field.RemoteList().RemoteWeb().RemoteSite().SPVersion == SPVersionFamily.SP2010)
            {
                //Get the SharePoint Column Calculated Status
                if (field.Type == NatdatefieldSP13)
                {
                    iscalculatedfield = true;
                }
                else
                {
                    // On SP2010, a field that is not the NatdatefieldSP13 type counts when it is
                    // visible and writable, and is not one of the two excluded names; NatfileSP13
                    // is also excluded when the destination list's ItemType is 106. For example, a
                    // hidden field on SP2010 yields false.
                    if (field.Hidden == false
                        && field.ReadOnlyField == false
                        && field.Name != NatextfieldSP13
                        && field.Name != NatcalcfieldSP13
                        && ! (field.Name == NatfileSP13 && _destinationList.ItemType == 106)
                        )
                    {
                        iscalculatedfield = true;
                    }
                }
            }
            return iscalculatedfield;
        }

        /// <summary>
        /// Returns true only on SP2016-or-later sites, and only when the field name equals one of
        /// four constants; earlier versions always give false.
        /// </summary>
        private bool IsDiscussionBoardField(SPField field)
        {
            bool iscalculatedfield = false;
            if (field.RemoteList().RemoteWeb().RemoteSite().SPVersion >= SPVersionFamily.SP2016)
            {
                if (field.Name == NatthreadingfieldSP13)
                {
                    iscalculatedfield = true;
                }
                else if ((field.Name) == NatmultilinefieldSP13)
                {
                    // These two early returns give the same result as setting the flag. The
                    // NatNumberfieldSP13 check below is reached only when neither of them matched.
                    return true;
                }
                else if ((field.Name) == NatsptlogfieldSP13)
                {
                    return true;
                }

                if (field.Name == NatNumberfieldSP13)
                {
                    iscalculatedfield = true;
                }
            }
            return iscalculatedfield;
        }

        /// <summary>
        /// True only when the field's own list has ItemType 880, the site is SP2016 or later, and
        /// the field name is one of the ten constants below.
        /// </summary>
        private bool IsCommunityField(SPField field)
        {
            bool iscommunityfield = false;
            if (field.RemoteList().ItemType == 880) //Community list item type
            {
                if (field.RemoteList().RemoteWeb().RemoteSite().SPVersion >= SPVersionFamily.SP2016)
                {
                    // Names are compared with ==, so a name matches only with exactly the same
                    // case.
                    if (field.Name == NatusersfieldSP13)
                    {
                        iscommunityfield = true;
                    }
                    else if (field.Name == NatdatetimefieldSP13)
                    {
                        iscommunityfield = true;
                    }
                    else if (field.Name == NatintfieldSP13)
                    {
                        iscommunityfield = true;
                    }
                    else if (field.Name == NatboolfieldSP13)
                    {
                        iscommunityfield = true;
                    }
                    else if (field.Name == NatmultiLinefieldSP13)
                    {
                        iscommunityfield = true;
                    }
                    else if (field.Name == NattexfieldSP13)
                    {
                        iscommunityfield = true;
                    }
                    else if (field.Name == NatcalculatedfieldSP13)
                    {
                        iscommunityfield = true;
                    }
                    else if (field.Name == NatwikifieldSP13)
                    {
                        iscommunityfield = true;
                    }
                    else if (field.Name == NathtmlfieldSP13)
                    {
                        iscommunityfield = true;
                    }
                    else if (field.Name == NatmaxitemsfieldSP13)
                    {
                        iscommunityfield = true;
                    }
                }
            }
            return iscommunityfield;
        }

        /// <summary>
        /// Checks whether the field is a Data Connection Field
        /// </summary>
        /// <param name="field">SPField object</param>
        private bool IsDataConnectionField(SPField field)
        {
            return false;
        }

        /// <summary>
        /// Checks whether the field is a News Feed Field
        /// </summary>
        /// <param name="field">SPField object</param>
        private bool IsNewsFeedField(SPField field)
        {
            // Matches by name alone, with no SharePoint version check, unlike the other
            // classifiers in this class.
            bool isnewsfeedfield = false;
            //Get the SharePoint Column NewsFeed Name
            if (field.Name == NatnewsfieldSP13)
            {
                isnewsfeedfield = true;
            }
            return isnewsfeedfield;
        }

        /// <summary>
        /// Converts the given XPlicaColumnDetails array into a ColumnDetails array
        /// </summary>
        /// <param name="inputList">The XPlicaColumnDetails array</param>
        /// <returns>A ColumnDetails array</returns>
        private XPlicaListManagement12.ColumnDetails[] ConvertXPlicaColumnDetails(XPlicaColumnDetails[] inputList)
        {
            // The result has one slot per input, in input order. inputList must not be null,
            // because its Length is read before anything else.
            XPlicaListManagement12.ColumnDetails[] columnDetils = new XPlicaListManagement12.ColumnDetails[inputList.Length];
            int index = 0;
            foreach (XPlicaColumnDetails xplicaColumnDetailsEntry in inputList)
            {
                XPlicaListManagement12.ColumnDetails columnDetailsEntry = new XPlicaListManagement12.ColumnDetails();
                // The input's Schema is stored as FieldSchema, while DefaultView and ContentType
                // keep the same names.
                columnDetailsEntry.FieldSchema = xplicaColumnDetailsEntry.Schema;
                columnDetailsEntry.DefaultView = xplicaColumnDetailsEntry.DefaultView;
                columnDetailsEntry.ContentType = xplicaColumnDetailsEntry.ContentType;
                columnDetils[index] = columnDetailsEntry;
                index++;
            }
            return columnDetils;
        }

        /// <summary>
        /// Converts the given ExternalContentTypeDetails array into an XPlicaExternalContentTypeDetails list
        /// </summary>
        /// <param name="externalContentTypeDetails">ExternalContentTypeDetails[] object</param>
        /// <returns>A XPlicaExternalContentTypeDetails list</returns>
        private List<XPlicaExternalContentTypeDetails> ConvertExternalContentTypeDetails(XPlicaListManagement14.ExternalContentTypeDetails[] externalContentTypeDetails)
        {
            // The list is created before the try so that something is always returned: an empty
            // list for null input, or the entries converted before an exception.
            List<XPlicaExternalContentTypeDetails> extConTypeDetails = new List<XPlicaExternalContentTypeDetails>();
            try
            {
                if (externalContentTypeDetails != null)
                {
                    foreach (XPlicaListManagement14.ExternalContentTypeDetails xplicaExtConDetailsEntry in externalContentTypeDetails)
                    {
                        XPlicaExternalContentTypeDetails extConTypeDetailsEntry = new XPlicaExternalContentTypeDetails();
                        extConTypeDetailsEntry.EntityName = xplicaExtConDetailsEntry.EntityName;
                        extConTypeDetailsEntry.EntityNameSpace = xplicaExtConDetailsEntry.EntityNameSpace;
                        extConTypeDetailsEntry.SystemInstance = xplicaExtConDetailsEntry.SystemInstance;
                        extConTypeDetailsEntry.SecondaryFields = xplicaExtConDetailsEntry.SecondaryFields;
                        extConTypeDetails.Add(extConTypeDetailsEntry);
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is logged rather than rethrown, so the return value alone does not
                // tell a partial list from a complete one.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportingConstants.CListDetailsCacheFile, ExportingConstants.CConvertExternalContentType, ex.Message); 
            }
            return extConTypeDetails;
        }

        /// <summary>
        /// This method adds the destination list column details for setting the column creation options.
        /// </summary>
        /// <param name="sourceField">Source List object</param>
        /// <param name="destinationField">Destination List object</param>
        /// <param name="columnType">Column type</param>
        private void AddDestinationColumnToList(SPField sourceField, SPField destinationField, ColumnType columnType)
        {
            // Any exception from either branch is logged here with the source column's internal
            // name, and the method returns normally. This includes exceptions from the nested
            // lookup list processing.
            try
            {
                // A non-null destination means a matching column already exists and only needs to
                // be associated. A null destination means the column has to be created or reported
                // as not created.
                if (destinationField != null)
                {
                    // A destination column already paired with any source field is skipped
                    // entirely, so the first source field that claims it keeps it.
                    if (!this._sourceListAssociatedFields.ContainsValue(destinationField))
                    {
                        // Only discussion board, community, data connection, publishing or system
                        // fields are written into the three maps here. Other matched fields reach
                        // only the choice, caching and default value steps below.
                        if (IsDiscussionBoardField(destinationField)
                            || IsCommunityField(destinationField)
                            || IsDataConnectionField(destinationField)
                            || destinationField.IsPublishingField() || destinationField.IsSystemField())
                        {
                            // Indexer assignment replaces any earlier entry for the same key
                            // instead of throwing.
                            _sourceListAssociatedFields[sourceField] = destinationField;
                            _destinationListUpdateFields[sourceField.InternalName] = destinationField;

                            // Ordinary columns build their metadata entry from the source field.
                            // Any other column type uses the destination's internal and display
                            // names, with the extra flag set to true.
                            if (columnType == ColumnType.Ordinary)
                            {
                                _sourceLibraryMetadataColumns[destinationField] = new LibraryMetadataColumn(sourceField);
                            }
                            else
                            {
                                _sourceLibraryMetadataColumns[destinationField] = new LibraryMetadataColumn(destinationField.InternalName, destinationField.Name, true);
                            }
                        }

                        // These two association calls run for every newly matched destination
                        // field, not just the special ones above.
                        AssociateDestinationListChoiceFields(destinationField);
                        AssociateDestinationListCachingFields(destinationField);

                        // A default is stored only for choice or multi-choice destination fields
                        // that are not in _unavailableFields, and only when
                        // _taskRunnerCore.IsListCreatedByXPlica is true. The ContainsKey check
                        // keeps Add from seeing the same field twice. The stored value is the
                        // source field's DefaultValue.
                        if (!this._unavailableFields.ContainsKey(destinationField)
                            && (destinationField.Type == ExportingConstants.NatchoicefieldSP10 ||
                                destinationField.Type == ExportingConstants.NatmultichoicefieldSP10)
                            && (_taskRunnerCore.IsListCreatedByXPlica && !_defaultChoiceFields.ContainsKey(destinationField)))
                        {
                            _defaultChoiceFields.Add(destinationField, sourceField.DefaultValue);
                        }
                    }
                }
                else
                {
                    // Holds the creator's failure text. It is cleared before the lookup retry and
                    // later prefixed to form the error detail.
                    string columnRemarks = string.Empty;
                    if (_fieldstoCreate != null)
                    {
                        // Fields listed in _siteColumnsList are not created here; the else branch
                        // below only queues their names in _siteColumns.
                        if (!this._siteColumnsList.ContainsKey(sourceField))
                        {
                            // This must run before AddFieldSchema. It resets and then fills the
                            // lookup, taxonomy or external content type targets that the creator
                            // reads for this field.
                            GetColumnCreationOptions(sourceField);
                            MappingColumns mappingcol = null;

                            try
                            {
                                // Mapping applies only when settings are loaded and the template
                                // name is non-empty. A failure here is logged, and creation still
                                // goes ahead with the schema unchanged or partly changed.
                                if (_columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                                {
                                    // Matches entries of type "Column" whose Source equals the
                                    // internal name, ignoring case; the first match is used.
                                    IEnumerable<MappingColumns> mappingColumn = _columnMappingSettings.ColumnMapping.columns.Where(targetColumn => targetColumn.type == "Column" && string.Equals(targetColumn.Source, sourceField.InternalName, StringComparison.InvariantCultureIgnoreCase));
                                    // When UseInternalNameForMapping is set, the mapping is not
                                    // written into the schema at all.
                                    if (mappingColumn != null && mappingColumn.Any() && !_taskSettings.Lookup.UseInternalNameForMapping)
                                    {
                                        mappingcol = mappingColumn.First();
                                        //Assigning mapped destination column display name for further process.
                                        sourceField.XmlSchemaNode().SetAttribute(Cdispname, mappingcol.Destination);
                                        // The source field's own schema node is changed, so the
                                        // column is created under the mapped display name. Its
                                        // name and ID attributes are overwritten with
                                        // Cmappedcolumn, but only where those attributes already
                                        // exist.
                                        if (sourceField.XmlSchemaNode().HasAttribute(Cname))
                                        {
                                            sourceField.XmlSchemaNode().SetAttribute(Cname, Cmappedcolumn);
                                        }
                                        if(sourceField.XmlSchemaNode().HasAttribute(CidName))
                                        {
                                            sourceField.XmlSchemaNode().SetAttribute(CidName, Cmappedcolumn);
                                        }
                                    }
                                }
                            }
                            catch(Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(CListDetailsCacheFile, CMapDestinationColumns, new object[] { sourceField.InternalName, ex.Message });
                            }

                            bool columnCreated = false;
                            // BCS secondary columns are never passed to the creator; the failure
                            // branch below deals with them.
                            if (!IsBCSSecondary(sourceField))
                            {
                                columnCreated = _fieldstoCreate.AddFieldSchema(sourceField, ref columnRemarks);
                            }

                            // Handle Lookup source column where destination column not present
                            if (!columnCreated && !IsLookupSecondary(sourceField) && !IsBCSSecondary(sourceField))
                            {
                                if (sourceField.Type == NatlookupNameSP10 || sourceField.Type == StlookupmulchoicefieldSP13)
                                {
                                    // ProcessList runs on the same task runner and can overwrite
                                    // these fields. The current field, lists and paths are
                                    // therefore saved here and put back in the finally block, even
                                    // when the nested run throws.
                                    var tempSrcFld= sourceField;
                                    var tempSrcList = _sourceList;
                                    var tempDestList = _destinationList;
#pragma warning disable CS0618 // Type or member is obsolete
                                    var tempCoreSrcList = _taskRunnerCore._sourceList;
                                    var tempCoreDestList = _taskRunnerCore._destinationList;
#pragma warning restore CS0618 // Type or member is obsolete
                                    var tempCoreDestListPath = _taskRunnerCore._destinationPath;
                                    var tempCoreSrcListPath = _taskRunnerCore._sourcePath;
                                    try
                                    {
                                    // The destination lists are cleared before the nested run.
                                    // This is why the saved tempDestList, not _destinationList,
                                    // supplies the destination web below.
                                    _destinationList = null;
#pragma warning disable CS0618 // Type or member is obsolete
                                    _taskRunnerCore._destinationList = null;
#pragma warning restore CS0618 // Type or member is obsolete
                                    columnRemarks = string.Empty;
                                    var lookupList = sourceField.LookupListName();
                                    // The target list is found by name on the web of the lookup's
                                    // source list. A null result skips migration, but the retry
                                    // below still runs.
                                    var remoteList = sourceField.LookupSourceList().RemoteWeb().GetList(lookupList);

                                    if (remoteList != null)
                                    {
                                        _taskRunnerCore.ProcessList(remoteList, tempDestList.RemoteWeb(), sourceField.LookupSourceList().RemoteWeb(), false, false, false);
                                        // The processed list's internal name is added to the task
                                        // runner's _processedLookuplists.
                                        _taskRunnerCore._processedLookuplists.Add(remoteList.InternalName);
                                    }
                                    }
                                    finally
                                    {
                                    sourceField = tempSrcFld;
                                    _sourceList = tempSrcList;
                                    _destinationList = tempDestList;
#pragma warning disable CS0618 // Type or member is obsolete
                                    _taskRunnerCore._sourceList = tempCoreSrcList;
                                    _taskRunnerCore._destinationList = tempCoreDestList;
#pragma warning restore CS0618 // Type or member is obsolete
                                    _taskRunnerCore._sourcePath = tempCoreSrcListPath;
                                    _taskRunnerCore._destinationPath = tempCoreDestListPath;
                                    }
                                    // If the nested processing threw, the state is restored, this
                                    // retry is skipped, and the exception goes to the outer catch.
                                    columnCreated = _fieldstoCreate.AddFieldSchema(sourceField, ref columnRemarks);
                                }
                            }

                            // Created columns are recorded in _unavailableFields, keyed by the
                            // source field.
                            if (columnCreated)
                            {
                                _unavailableFields.Add(sourceField, sourceField);
                            }
                            else
                            {
                                // Ignore the lookup list secondary columns from tracking -- All other columns are written to log
                                if (!IsLookupSecondary(sourceField) && !IsBCSSecondary(sourceField))
                                {
                                    // A failure is reported with ActionResult 0 and the creator's
                                    // remarks. A detail line is also appended to
                                    // _fieldErrorDescription: for a column "Owner" it is SColumn +
                                    // "Owner" + SFailedInDetail + remarks.
                                    _taskRunnerCore.ActionResult = 0;
                                    _taskRunnerCore.ActionDestinationItemName = sourceField.InternalName;
                                    _taskRunnerCore.Actionstatus = ExportingConstants.CcolumnName + sourceField.InternalName + ExportingConstants.SNotCreated;
                                    _taskRunnerCore.ActionRemarks = columnRemarks;
                                    columnRemarks = ExportingConstants.SColumn + sourceField.InternalName + ExportingConstants.SFailedInDetail + columnRemarks;
                                    _fieldErrorDescription = AppendActionString(_fieldErrorDescription, columnRemarks);

                                    // Failed lookup columns are also passed to AddLookupList
                                    // together with their own source list.
                                    if (sourceField.Type == ExportingConstants.NatlookupNameSP10 || sourceField.Type == ExportingConstants.StlookupmulchoicefieldSP13)
                                    {
                                        _taskRunnerCore.AddLookupList(sourceField.RemoteList(), sourceField);
                                    }

                                    _canProceedMigration = true;

                                    _taskRunnerCore.TrackImportProcess();
                                }
                                else if (IsBCSSecondary(sourceField))
                                {
                                    _unavailableFields.Add(sourceField, sourceField);
                                }
                            }
                        }
                        else
                        {
                            // For site columns, the same mapping lookup picks the name to queue.
                            // Unlike the branch above, UseInternalNameForMapping is not checked
                            // and the schema is left untouched.
                            MappingColumns mappingcol = null;
                            if (_columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                            {
                                IEnumerable<MappingColumns> mappingColumn = _columnMappingSettings.ColumnMapping.columns.Where(targetColumn => targetColumn.type == "Column" && string.Equals(targetColumn.Source, sourceField.InternalName, StringComparison.InvariantCultureIgnoreCase));
                                if (mappingColumn != null && mappingColumn.Any())
                                {
                                    mappingcol = mappingColumn.First();
                                }
                            }
                            if (mappingcol != null)
                            {
                                // For example, a Source "Region" mapped to Destination "Area"
                                // queues "Area"; with no mapping, "Region" is queued.
                                _siteColumns.Add(mappingcol.Destination);
                            }
                            else
                            {
                                _siteColumns.Add(sourceField.InternalName);
                            }
                        }
                    }
                    else
                    {
                        // Reached when there is no field creator. The column is reported as not
                        // created with ActionResult -1.
                        this._taskRunnerCore.ActionResult = -1;
                        this._taskRunnerCore.ActionDestinationItemName = sourceField.InternalName;
                        this._taskRunnerCore.Actionstatus = ExportingConstants.CcolumnName + sourceField.InternalName + ExportingConstants.SNotCreated;

                        // Both the source and destination item names report the source field's
                        // internal name.
                        this._taskRunnerCore.ActionSourceItemName = sourceField.InternalName;
                        this._taskRunnerCore.ActionDestinationItemName = sourceField.InternalName;
                        // The system-level remark is added only for SP2013 destinations, and only
                        // when there is no x64 updater or it cannot update system metadata. Other
                        // versions get no remark.
                        if (_destinationList.RemoteWeb().RemoteSite().SPVersion == SPVersionFamily.SP2013)
                        {
                            if (_x64Updater == null || !_x64Updater.CanUpdateSystemMetadata)
                            {
                                _taskRunnerCore.ActionRemarks = CSystemlevelmetadatacolumn;
                            }
                        }
                        this._taskRunnerCore.TrackImportProcess();

                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportingConstants.CListDetailsCacheFile, ExportingConstants.CAddDestinationColumn, new object[] { sourceField.InternalName, ex.Message });
            }
        }

        /// <summary>
        /// Determines whether the given column is a lookup column
        /// </summary>
        /// <param name="sourcefield">SPField object</param>
        /// <returns>True or False</returns>
        private bool IsLookupSecondary(SPField sourcefield)
        {
            try
            {
                // A field counts as lookup secondary when its schema has the attribute named by
                // Field, and that value, read as a GUID, names a field found in the cache's
                // _sourceList.
                if (sourcefield.XmlSchemaNode().HasAttribute(Field))
                {
                    // A value that is not a valid GUID makes new Guid throw FormatException, which
                    // is logged and gives false.
                    if (_sourceList.RemoteFields().RemoteField(new Guid(sourcefield.XmlSchemaNode().GetAttribute(Field))) != null)
                    {
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportingConstants.CListDetailsCacheFile, ExportingConstants.CIsLookupSecondary, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Determines whether the given column is a BCS Secondary Column
        /// </summary>
        /// <param name="sourcefield">SPField object</param>
        /// <returns>True or False</returns>
        private bool IsBCSSecondary(SPField sourcefield)
        {
            try
            {
                // Both conditions are required: the XAttRLIdcol attribute and "_ID" in the
                // internal name. Contains compares case-sensitively, so "Customer_ID" matches but
                // "Customer_Id" does not.
                if (sourcefield.XmlSchemaNode().HasAttribute(XAttRLIdcol))
                {
                    if (sourcefield.InternalName.Contains("_ID"))
                    {
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportingConstants.CListDetailsCacheFile, ExportingConstants.CIsLookupSecondary, ex.Message);
            }
            return false;
        }

        /// <summary>
        /// Identifies the column creation options for the corresponding source column from the Calumn Creation Options file
        /// </summary>
        /// <param name="sourceField"></param>
        private void GetColumnCreationOptions(SPField sourceField)
        {
            try
            {
                // When the manager or template name is missing, nothing is reset, and
                // _fieldstoCreate keeps whatever targets an earlier call left.
                if (_columnCreationOptionsManager != null && _taskSettings.Lookup.ColumnCreationOptionTemplateName != string.Empty)
                {
                    // All targets are cleared first, so options from the previously processed
                    // field cannot carry over to this one.
                    _fieldstoCreate.EnableCustomOptions = false;
                    _fieldstoCreate.TargetValue = string.Empty;
                    _fieldstoCreate.TargetLookupList = string.Empty;
                    _fieldstoCreate.TargetTermSetID = string.Empty;
                    _fieldstoCreate.TargetTermStoreName = string.Empty;
                    _fieldstoCreate.TargetTermGroup = string.Empty;
                    _fieldstoCreate.TargetExternalContentType = string.Empty;

                    // Only lookup, taxonomy and business data types search the options. Any other
                    // type leaves custom options switched off.
                    switch (sourceField.Type)
                    {
                        case NatlookupNameSP10:
                        case StlookupmulchoicefieldSP13:
                            {
                                // Both lookup types match entries whose sourceType is
                                // NatlookupNameSP10, so a multi-lookup column uses the same
                                // entries as a single lookup. Column name and type are compared
                                // ignoring case, and the first match wins.
                                IEnumerable<ColumnOptions> columnOption = _columnCreationOptionsManager.columnOption.columns.Where(options => string.Equals(options.sourceColumn, sourceField.InternalName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(options.sourceType, NatlookupNameSP10, StringComparison.InvariantCultureIgnoreCase));
                                if (columnOption != null && columnOption.Any())
                                {
                                    ColumnOptions columnOptions = columnOption.First();
                                    if (columnOptions != null)
                                    {
                                        _fieldstoCreate.EnableCustomOptions = true;
                                        _fieldstoCreate.TargetValue = columnOptions.TargetValue;
                                        _fieldstoCreate.TargetLookupList = columnOptions.TargetLookupList;
                                    }
                                }
                            }
                            break;
                        case NatmanagedMetadataNameSP10:
                        case SttaxonomyhiddenlistfieldSP13:
                            {
                                // For taxonomy columns, the entry's TargetValue becomes the term
                                // set ID, alongside the term store name and term group.
                                IEnumerable<ColumnOptions> columnOption = _columnCreationOptionsManager.columnOption.columns.Where(taxoptions => string.Equals(taxoptions.sourceColumn, sourceField.InternalName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(taxoptions.sourceType, NatmanagedMetadataNameSP10, StringComparison.InvariantCultureIgnoreCase));
                                if (columnOption != null && columnOption.Any())
                                {
                                    ColumnOptions columnOptions = columnOption.First();
                                    if (columnOptions != null)
                                    {
                                        _fieldstoCreate.EnableCustomOptions = true;
                                        _fieldstoCreate.TargetTermSetID = columnOptions.TargetValue;
                                        _fieldstoCreate.TargetTermStoreName = columnOptions.TargetTermStoreName;
                                        _fieldstoCreate.TargetTermGroup = columnOptions.TargetTermGroup;
                                    }
                                }
                            }
                            break;
                        case NatbusinessdataNameSP10:
                            {
                                // The entry's sourceType is compared with NatbusinessdataTypeSP10,
                                // a different constant from the case label
                                // NatbusinessdataNameSP10.
                                IEnumerable<ColumnOptions> columnOption = _columnCreationOptionsManager.columnOption.columns.Where(extoptions => string.Equals(extoptions.sourceColumn, sourceField.InternalName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(extoptions.sourceType, NatbusinessdataTypeSP10, StringComparison.InvariantCultureIgnoreCase));
                                if (columnOption != null && columnOption.Any())
                                {
                                    ColumnOptions columnOptions = columnOption.First();
                                    if (columnOptions != null)
                                    {
                                        _fieldstoCreate.EnableCustomOptions = true;
                                        _fieldstoCreate.TargetValue = columnOptions.TargetValue;
                                        _fieldstoCreate.TargetExternalContentType = columnOptions.TargetExternalContentType;
                                    }
                                }
                            }
                            break;
                        default:
                            _fieldstoCreate.EnableCustomOptions = false;
                            break;
                    }
                }
            }
            catch (Exception exp)
            {
                // The error is logged with the column's internal name. The creator keeps whatever
                // targets were set before the exception.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CColumnCreationOptionsFile, CColumnOptionManageFail, new object[] { sourceField.InternalName, exp.Message });
            }
        }

        /// <summary>
        /// Identifies the Site Column creation options for the corresponding source column from the Calumn Creation Options file
        /// </summary>
        /// <param name="sourceField"></param>
        private void GetSiteColumnCreationOptions(SPField sourceField)
        {
            try
            {
                // Same steps as GetColumnCreationOptions, but applied to _sitefieldstoCreate and
                // logged under CConsiteColumnOptionManageFail. The reset and the no-reset case
                // behave the same way.
                if (_columnCreationOptionsManager != null && _taskSettings.Lookup.ColumnCreationOptionTemplateName != string.Empty)
                {
                    _sitefieldstoCreate.EnableCustomOptions = false;
                    _sitefieldstoCreate.TargetValue = string.Empty;
                    _sitefieldstoCreate.TargetLookupList = string.Empty;
                    _sitefieldstoCreate.TargetTermSetID = string.Empty;
                    _sitefieldstoCreate.TargetTermStoreName = string.Empty;
                    _sitefieldstoCreate.TargetTermGroup = string.Empty;
                    _sitefieldstoCreate.TargetExternalContentType = string.Empty;

                    switch (sourceField.Type)
                    {
                        case NatlookupNameSP10:
                        case StlookupmulchoicefieldSP13:
                            {
                                // As for list columns, lookup and multi-lookup fields both match
                                // entries of sourceType NatlookupNameSP10, ignoring case, and the
                                // first entry wins.
                                IEnumerable<ColumnOptions> columnOption = _columnCreationOptionsManager.columnOption.columns.Where(options => string.Equals(options.sourceColumn, sourceField.InternalName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(options.sourceType, NatlookupNameSP10, StringComparison.InvariantCultureIgnoreCase));
                                if (columnOption != null && columnOption.Any())
                                {
                                    ColumnOptions columnOptions = columnOption.First();
                                    if (columnOptions != null)
                                    {
                                        _sitefieldstoCreate.EnableCustomOptions = true;
                                        _sitefieldstoCreate.TargetValue = columnOptions.TargetValue;
                                        _sitefieldstoCreate.TargetLookupList = columnOptions.TargetLookupList;
                                    }
                                }
                            }
                            break;
                        case NatmanagedMetadataNameSP10:
                        case SttaxonomyhiddenlistfieldSP13:
                            {
                                IEnumerable<ColumnOptions> columnOption = _columnCreationOptionsManager.columnOption.columns.Where(taxoptions => string.Equals(taxoptions.sourceColumn, sourceField.InternalName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(taxoptions.sourceType, NatmanagedMetadataNameSP10, StringComparison.InvariantCultureIgnoreCase));
                                if (columnOption != null && columnOption.Any())
                                {
                                    ColumnOptions columnOptions = columnOption.First();
                                    if (columnOptions != null)
                                    {
                                        _sitefieldstoCreate.EnableCustomOptions = true;
                                        // As for list columns, a taxonomy entry's TargetValue is
                                        // stored as the term set ID.
                                        _sitefieldstoCreate.TargetTermSetID = columnOptions.TargetValue;
                                        _sitefieldstoCreate.TargetTermStoreName = columnOptions.TargetTermStoreName;
                                        _sitefieldstoCreate.TargetTermGroup = columnOptions.TargetTermGroup;
                                    }
                                }
                            }
                            break;
                        case NatbusinessdataNameSP10:
                            {
                                // Business data entries are matched on NatbusinessdataTypeSP10,
                                // and they supply the target value and the external content type.
                                IEnumerable<ColumnOptions> columnOption = _columnCreationOptionsManager.columnOption.columns.Where(extoptions => string.Equals(extoptions.sourceColumn, sourceField.InternalName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(extoptions.sourceType, NatbusinessdataTypeSP10, StringComparison.InvariantCultureIgnoreCase));
                                if (columnOption != null && columnOption.Any())
                                {
                                    ColumnOptions columnOptions = columnOption.First();
                                    if (columnOptions != null)
                                    {
                                        _sitefieldstoCreate.EnableCustomOptions = true;
                                        _sitefieldstoCreate.TargetValue = columnOptions.TargetValue;
                                        _sitefieldstoCreate.TargetExternalContentType = columnOptions.TargetExternalContentType;
                                    }
                                }
                            }
                            break;
                        default:
                            _sitefieldstoCreate.EnableCustomOptions = false;
                            break;
                    }
                }
            }
            catch (Exception exp)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CColumnCreationOptionsFile, CConsiteColumnOptionManageFail, new object[] { sourceField.InternalName, exp.Message });
            }
        }


    }
}
