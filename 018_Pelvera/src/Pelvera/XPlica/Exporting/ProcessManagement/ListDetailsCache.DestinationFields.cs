/*
 * Builds up the destination-side field groups that ListDetailsCache exposes, and the read-only
 * properties that hand them out. AssociateSpecificValueFields matches mapping columns to
 * destination fields by internal or display name. For each match it takes the field out of the
 * source library metadata columns and records it in the specific-value map and the display-name
 * keyed update map. It then passes the field on to the choice and lookup-caching association.
 * PrepareExternalSourceAssociatedColumns and PrepareTaxonomyHiddenNoteFields fill their own
 * collections from the mapping settings and from both lists' fields. Each method writes into
 * collections held as fields of the class, and it catches and logs exceptions instead of
 * rethrowing them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Pelvera.XPlica;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using DocumentFormat.OpenXml.Vml.Office;
using Microsoft.SharePoint.Client;
using Pelvera.XPlica.Exporting.Model;
using IContentTypeField = RemoteSiteModel.RemoteListField;
using ISourceList = RemoteSiteModel.SiteList;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    partial class ListDetailsCache : System.IDisposable
    {
        /// <summary>
        /// Associate the Specific Value Fields 
        /// </summary>
        private void AssociateSpecificValueFields()
        {
            // One try covers the whole pass, so the first exception stops all remaining mapping
            // columns and is only logged. Fields registered before that point stay in the maps.
            try
            {
                // The pass runs only when a destination list and mapping settings exist and the
                // template name is not the empty string. A null template name is not equal to
                // string.Empty, so only the empty string stops the pass here.
                if (_destinationList != null && _columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                {
                    // Only mapping columns whose type matches the value from
                    // XPlicaListManagement15.br.kl() take part, and the comparison ignores case.
                    foreach (MappingColumns mColumns in from specificFields in _columnMappingSettings.ColumnMapping.columns
                                                        where string.Equals(specificFields.type, XPlicaListManagement15.br.kl(), StringComparison.InvariantCultureIgnoreCase)
                                                        select specificFields)
                    {
                        IEnumerable<IContentTypeField> cFields = null;
                        // UseInternalNameForMapping decides which field name Destination is
                        // compared against. For example, with the flag false, a Destination of
                        // "status" matches a field whose display name is "Status".
                        if (_taskSettings.Lookup.UseInternalNameForMapping)
                        {
                            // The query is deferred, so GetListFields() runs when the inner
                            // foreach enumerates it. Zero, one or several fields may match, and
                            // each of them is registered.
                            cFields = from dField in _destinationList.GetListFields().Cast<IContentTypeField>()
                                      where string.Equals(dField.GetInternalName(), mColumns.Destination, StringComparison.InvariantCultureIgnoreCase)
                                      select dField;
                        }
                        else
                        {
                            cFields = from dField in _destinationList.GetListFields().Cast<IContentTypeField>()
                                      where string.Equals(dField.GetDisplayName(), mColumns.Destination, StringComparison.InvariantCultureIgnoreCase)
                                      select dField;
                        }

                        // When no field matches, the mapping column is skipped without a log
                        // entry.
                        foreach (IContentTypeField cField in cFields)
                        {
                            // The null check allows for a cache built without library metadata
                            // columns. When a field gets a specific value, it is dropped from that
                            // map so it is kept only in the specific-value map.
                            if (_sourceLibraryMetadataColumns != null && _sourceLibraryMetadataColumns.ContainsKey(cField))
                            {
                                _sourceLibraryMetadataColumns.Remove(cField);
                            }

                            // Dictionary.Add throws when the field is already a key, for example
                            // when two mapping columns name the same destination field. The outer
                            // catch then logs the error and ends the pass.
                            _specificValueFields.Add(cField, mColumns);

                            IContentTypeField field = null;
                            // The update map is keyed by GetDisplayName(). If a field with that key is
                            // already present, it is kept and this one is not added.
                            if (!_destinationListUpdateFields.TryGetValue(cField.GetDisplayName(), out field))
                            {
                                _destinationListUpdateFields.Add(cField.GetDisplayName(), cField);
                            }
                            // Choice and caching association runs for every matched field, even
                            // when the update map already held a field under the same display
                            // name.
                            AssociateDestinationListChoiceFields(cField);
                            AssociateDestinationListCachingFields(cField);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is written to the log, not the stack trace.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.aew(), XPlicaListManagement15.br.agj(), ex.Message);
            }
        }

        #region Prepare External Source Fields for Update

        /// <summary>
        /// Adds each external DataColumn whose name equals, ignoring case, one of ten file or
        /// folder metadata settings whose option is ExternalColumn. For example, with
        /// FileCreatedDateOptions set to ExternalColumn and FileCreatedDate set to "Created On", a
        /// column named "created on" is added.
        /// </summary>
        private void PrepareExternalSourceAssociatedColumns(List<DataColumn> columns)
        {
            // A null list adds nothing. Repeated calls append again, because the list is not
            // checked for existing entries.
            if (columns != null)
            {
                foreach (DataColumn column in columns)
                {
                    string columnName = column.ColumnName;

                    // The try sits inside the loop, so a failure on one column, such as a null
                    // MetadataSettings, is logged and the next column is still checked.
                    try
                    {
                        // In the else-if chain the first matching setting wins, so a column named
                        // for several settings is added only once per call.
                        if (_columnMappingSettings.MetadataSettings.FileCreatedDateOptions == SystemDateUpdateOptions.ExternalColumn &&
                           String.Compare(_columnMappingSettings.MetadataSettings.FileCreatedDate, columnName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            _externalSourceAssociatedColumns.Add(column);
                        else if (_columnMappingSettings.MetadataSettings.FileModifiedDateOptions == SystemDateUpdateOptions.ExternalColumn &&
                           String.Compare(_columnMappingSettings.MetadataSettings.FileModifiedDate, columnName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            _externalSourceAssociatedColumns.Add(column);
                        else if (_columnMappingSettings.MetadataSettings.FileCreatedByOptions == SystemUserUpdateOptions.ExternalColumn &&
                           String.Compare(_columnMappingSettings.MetadataSettings.FileCreatedBy, columnName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            _externalSourceAssociatedColumns.Add(column);
                        else if (_columnMappingSettings.MetadataSettings.FileModifiedByOptions == SystemUserUpdateOptions.ExternalColumn &&
                           String.Compare(_columnMappingSettings.MetadataSettings.FileModifiedBy, columnName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            _externalSourceAssociatedColumns.Add(column);
                        else if (_columnMappingSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.ExternalColumn &&
                           String.Compare(_columnMappingSettings.MetadataSettings.FileContentType, columnName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            _externalSourceAssociatedColumns.Add(column);
                        else if (_columnMappingSettings.MetadataSettings.FolderCreatedDateOptions == SystemDateUpdateOptions.ExternalColumn &&
                                  String.Compare(_columnMappingSettings.MetadataSettings.FolderCreatedDate, columnName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            _externalSourceAssociatedColumns.Add(column);
                        else if (_columnMappingSettings.MetadataSettings.FolderModifiedDateOptions == SystemDateUpdateOptions.ExternalColumn &&
                                 String.Compare(_columnMappingSettings.MetadataSettings.FolderModifiedDate, columnName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            _externalSourceAssociatedColumns.Add(column);
                        else if (_columnMappingSettings.MetadataSettings.FolderCreatedByOptions == SystemUserUpdateOptions.ExternalColumn &&
                                 String.Compare(_columnMappingSettings.MetadataSettings.FolderCreatedBy, columnName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            _externalSourceAssociatedColumns.Add(column);
                        else if (_columnMappingSettings.MetadataSettings.FolderModifiedByOptions == SystemUserUpdateOptions.ExternalColumn &&
                                String.Compare(_columnMappingSettings.MetadataSettings.FolderModifiedBy, columnName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            _externalSourceAssociatedColumns.Add(column);
                        else if (_columnMappingSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.ExternalColumn &&
                                String.Compare(_columnMappingSettings.MetadataSettings.FolderContentType, columnName, StringComparison.InvariantCultureIgnoreCase) == 0)
                            _externalSourceAssociatedColumns.Add(column);
                    }
                    catch (Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.aey(), XPlicaListManagement15.br.agi(), ex.Message); }
                }
            }
        }

        #endregion Prepare External Source Fields for Update

        #region Prepare Local Caching Fields for Update

        /// <summary>
        /// Called for every destination field matched in AssociateSpecificValueFields. Only lookup
        /// fields are kept, and the Contains check adds each one at most once.
        /// </summary>
        private void AssociateDestinationListCachingFields(IContentTypeField field)
        {
            try
            {
                // Contains uses the list's equality test for the field type, so a different object
                // for the same field could still be added.
                if (field.IsLookup() && !_localLookupCachingFields.Contains(field))
                    _localLookupCachingFields.Add(field);
            }
            catch (Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.aey(), XPlicaListManagement15.br.agh(), ex.Message); }
        }

        #endregion

        /// <summary>
        /// First the candidate fields are collected from both lists. Then a candidate is kept only
        /// when its GetInternalName() equals the GetFieldRef() value of some field in either
        /// list. The two fixed names below are then added directly when they exist.
        /// </summary>
        private void PrepareTaxonomyHiddenNoteFields()
        {
            // Holds the candidate fields only for the length of this call. The finally block
            // empties it.
            List<IContentTypeField> chFields = new List<IContentTypeField>();
            try
            {
                // The source list's candidates are collected before the destination list's. A
                // field is a candidate when its GetFieldTypeName() equals the value from
                // XPlicaListManagement15.br.adl().
                foreach (IContentTypeField field in _sourceList.GetListFields())
                {
                    if (field.GetFieldTypeName() == XPlicaListManagement15.br.adl())
                    {
                        chFields.Add(field);
                    }
                }
                foreach (IContentTypeField field in _destinationList.GetListFields())
                {
                    if (field.GetFieldTypeName() == XPlicaListManagement15.br.adl())
                    {
                        chFields.Add(field);
                    }
                }

                // Nothing here checks for existing entries, so a candidate referenced by several
                // fields is passed to Add once per reference. Each candidate also calls
                // GetListFields() again on both lists.
                foreach (IContentTypeField ctField in chFields)
                {
                    foreach (IContentTypeField sField in _sourceList.GetListFields())
                    {
                        if (ctField.GetInternalName() == sField.GetFieldRef())
                            _taxonomyHiddenNoteFields.Add(ctField);
                    }
                    foreach (IContentTypeField dField in _destinationList.GetListFields())
                    {
                        if (ctField.GetInternalName() == dField.GetFieldRef())
                            _taxonomyHiddenNoteFields.Add(ctField);
                    }
                }

                // The fixed-name lookups run after the candidate loop and can add a field that the
                // loop already added.
                IContentTypeField sHiddenNoteField = _sourceList.GetListFields().GetByInternalNameOrTitle(XPlicaListManagement15.br.adm());
                if (sHiddenNoteField != null)
                    _taxonomyHiddenNoteFields.Add(sHiddenNoteField);

                IContentTypeField sHiddenNoteMultiField = _sourceList.GetListFields().GetByInternalNameOrTitle(XPlicaListManagement15.br.adn());
                if (sHiddenNoteMultiField != null)
                    _taxonomyHiddenNoteFields.Add(sHiddenNoteMultiField);

                // The same two names are looked up in the destination list. A missing field yields
                // null and is skipped.
                IContentTypeField dHiddenNoteField = _destinationList.GetListFields().GetByInternalNameOrTitle(XPlicaListManagement15.br.adm());
                if (dHiddenNoteField != null)
                    _taxonomyHiddenNoteFields.Add(dHiddenNoteField);

                IContentTypeField dHiddenNoteMultiField = _destinationList.GetListFields().GetByInternalNameOrTitle(XPlicaListManagement15.br.adn());
                if (dHiddenNoteMultiField != null)
                    _taxonomyHiddenNoteFields.Add(dHiddenNoteMultiField);

            }
            catch (Exception ex)
            {
                // A failure ends the remaining lookups, but entries already added to
                // _taxonomyHiddenNoteFields stay.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.aey(), XPlicaListManagement15.br.adp(), ex.Message);
            }
            finally
            {
                // Clearing the local list does not affect _taxonomyHiddenNoteFields, which holds
                // its own references to the chosen fields.
                chFields.Clear();
                chFields = null;
            }
        }

        #region IListCache Members

        /// <summary>
        /// These properties return the cache's own collection instances, so any change a caller
        /// makes to them changes the cache itself.
        /// </summary>
        public ISourceList SourceList
        {
            get { return _sourceList; }
        }

        public ISourceList DestinationList
        {
            get { return _destinationList; }
        }

        public IContentTypeField ContentTypeField
        {
            get
            {
                return _contentTypeField;
            }
        }

        public string FieldCreationError
        {
            get
            {
                return _fieldErrorDescription;
            }
        }


        public IContentTypeField ContentTypeIDField
        {
            get
            {
                return _contentTypeIDField;
            }
        }


        /// <summary>
        /// Maps an external column to its destination field. CopyExternalAssociatedFields below
        /// holds the reverse direction, from field to column.
        /// </summary>
        public System.Collections.Generic.Dictionary<System.Data.DataColumn,IContentTypeField> ExternalSourceAssociatedFields        
        {
            get { return _externalSourceAssociatedFields; }
        }

        public System.Collections.Generic.Dictionary<IContentTypeField,System.Data.DataColumn> CopyExternalAssociatedFields
        {
            get { return _copyExternalSourceAssociatedFields; }
        }

        /// <summary>
        /// Filled by AssociateSpecificValueFields, and each destination field appears at most once
        /// because Add rejects a duplicate key.
        /// </summary>
        public System.Collections.Generic.Dictionary<IContentTypeField,MappingColumns> SpecifcValueFields
        {
            get { return _specificValueFields; }
        }

        public System.Collections.Generic.Dictionary<string,IContentTypeField> MappedSystemFields
        {
            get { return _MappedSystemFields; }
        }

        /// <summary>
        /// Filled by PrepareExternalSourceAssociatedColumns in the order the columns were supplied.
        /// </summary>
        public List<DataColumn> ExternalSourceAssociatedColumns
        {
            get { return _externalSourceAssociatedColumns; }
        }

        public System.Collections.Generic.Dictionary<IContentTypeField, IContentTypeField> SourceListAssociatedFields
        {
            get { return _sourceListAssociatedFields; }
        }

        public System.Collections.Generic.List<string> SourceListUnavailableFields
        {
            get { return _sourceListUnavailableFields; }
        }

        public System.Collections.Generic.List<string> SourceListSystemFields
        {
            get { return _sourceListSystemFields; }
        }


        public Dictionary<string, ContentTypeSource> UsedContentTypes
        {
            get { return _usedContentTypes; }
        }

        public System.Collections.Generic.Dictionary<IContentTypeField, System.Collections.Specialized.StringCollection> ChoiceFields
        {
            get { return _destinationListChoiceUpdateFields; }
        }

        /// <summary>
        /// Can be null, which is why AssociateSpecificValueFields checks it before removing fields
        /// that got a specific value.
        /// </summary>
        public Dictionary<IContentTypeField, LibraryMetadataColumn> SourceLibraryMetadataColumns
        {
            get { return _sourceLibraryMetadataColumns; }
        }

        public Dictionary<string, IContentTypeField> AllFields
        {
            // This holds every destination field registered for update, keyed by GetDisplayName(), with
            // the first field registered for each key.
            get { return _destinationListUpdateFields; }
        }

        /// <summary>
        /// Holds the lookup fields collected by AssociateDestinationListCachingFields, without
        /// repeated entries.
        /// </summary>
        public List<IContentTypeField> LocalCachingFields
        {
            get
            {
                return _localLookupCachingFields;
            }
        }

        /// <summary>
        /// Check whether the query is allowed to execute on Source List
        /// </summary>
        public bool IsSafeQueryExecutionStartedOnSourceList
        {
            get
            {
                return _isSafeQueryExecutionStartedOnSourceList;
            }

            // The setter stores the value without any check or side effect.
            set
            {
                _isSafeQueryExecutionStartedOnSourceList = value;
            }
        }

        #endregion


        /// <summary>
        /// Keyed by list, so at most one lookup field is recorded for each list.
        /// </summary>
        public System.Collections.Generic.Dictionary<ISourceList, IContentTypeField> ListWithLookupColumn
        {
            get { return _listWithLookupColumns; }
        }

        public System.Collections.Generic.Dictionary<IContentTypeField, System.Collections.Specialized.StringCollection> DefaultChoiceFields
        {
            get
            {
                return _defaultChoiceFields;
            }
        }
        /// <summary>
        /// Compares the display name against eight values in turn. For four of them the result is
        /// the compared value itself, which equals the input, and for the other four a different
        /// value is returned. Any other input, for example "Title", comes back unchanged.
        /// </summary>
        private string GetInternalNameForFileSystemProperty(string displayName)
        {
            // Starting from the input means every name that no branch matches is returned as it
            // was given.
            string internalName = displayName;

            if (displayName == XPlicaListManagement15.br.aci())
            {
                internalName = XPlicaListManagement15.br.aci();
            }
            else if (displayName == XPlicaListManagement15.br.afy())
            {
                internalName = XPlicaListManagement15.br.afy();
            }
            else if (displayName == XPlicaListManagement15.br.acm())
            {
                internalName = XPlicaListManagement15.br.agd();
            }
            else if (displayName == XPlicaListManagement15.br.afs())
            {
                internalName = XPlicaListManagement15.br.age();
            }
            else if (displayName == XPlicaListManagement15.br.afz())
            {
                internalName = XPlicaListManagement15.br.afz();
            }
            else if (displayName == XPlicaListManagement15.br.aga())
            {
                internalName = XPlicaListManagement15.br.agf();
            }
            else if (displayName == XPlicaListManagement15.br.agb())
            {
                internalName = XPlicaListManagement15.br.agb();
            }
            else if (displayName == XPlicaListManagement15.br.agc())
            {
                internalName = XPlicaListManagement15.br.agg();
            }

            // Only the first equal branch applies, because the comparisons are exact and
            // case-sensitive.
            return internalName;
        }

    }
}
