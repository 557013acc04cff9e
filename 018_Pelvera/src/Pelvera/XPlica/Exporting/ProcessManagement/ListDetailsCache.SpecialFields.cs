using System;
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting.Lists;
using Pelvera.Windows.Application.Logging;
using System.IO;
using XPlicaListManagement15;
using Pelvera.Office.DocumentViewer.FolderExplorer;
using System.Web.UI.WebControls;
using System.Windows.Forms;
using System.Linq;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.WorkflowServices;
using Pelvera.SharePoint.Remoting;
using Version = Pelvera.SharePoint.Remoting.SPVersion;
using List = RemoteSiteModel.SiteList;
using View = Pelvera.XPlica.Exporting.ProcessManagement.ListDetailsCache.FilePathInformation;
using Field = RemoteSiteModel.RemoteListField;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// Class that holds a copy of all property values in order to enable seamless list retrieval.
    /// </summary>
    internal partial class ListDetailsCache : IDisposable
    {
        /// <summary>
        /// Enum of column types - A possible case that would work for all migrations.
        /// </summary>
        private enum ColumnType
        {
            /// <summary>
            /// Members are listed in declaration order, so their numeric values follow from that
            /// order; inserting or reordering members changes those values.
            /// </summary>
            Title,
            Body,
            StartDate,
            EndDate,
            Expires,
            Ordinary,
        }
        /// <summary>
        /// Pairs a source view with the destination view whose internal name equals the source
        /// view's Id. Returns null when either side is missing, when no match exists, or when the
        /// lookup throws; the exception is logged, not rethrown.
        /// </summary>
        private View GetAssociateDestinationView(View sourceView)
        {
            View dView = null;
            try
            {
                if (sourceView != null && _destinationList != null)
                {
                    // The lookup key is the source view's Id, so a match depends on destination
                    // views having been created under that same identifier.
                    dView = _destinationList.Views.GetViewByInternalName(sourceView.Id);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.GetAssociateDestinationViewLabel(), Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.GetAssociateDestinationViewError(), ex.Message);
            }
            return dView;
        }

        /// <summary>
        /// These view collections are handed out by reference, so callers that change them change
        /// the cache's own state.
        /// </summary>
        public List<string> SourceListUnavailableViews
        {
            get { return _sourceListUnavailableViews; }
        }

        public Dictionary<View, View> DestinationListUpdateViews
        {
            get { return _destinationListUpdateViews; }
        }

        public List<View> DestinationListCreateViews
        {
            get { return _destinationListCreateViews; }
        }

        public List<View> DestinationListOverwriteViews
        {
            get { return _destinationListOverwriteViews; }
        }

        /// <summary>
        /// Fetches the taxonomy hidden fields from the source list.
        /// </summary>
        public List<Field> TaxHTFields
        {
            get { return _taxonomyHiddenNoteFields; }
        }

        /// <summary>
        /// Gets a value indicating whether this instance can proceed migration.
        /// When the source structure is created, you can proceed with migration.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance can proceed migration; otherwise, <c>false</c>.
        /// </value>
        public bool IsSourceStructureCreated
        {
            // This flag holds the only state behind IsSourceStructureCreated; the property name
            // describes creation, but any caller may set it freely.
            get { return _canProceedMigration; }
            set { _canProceedMigration = value; }
        }    

        /// <summary>
        /// Fetches the associated field types for special columns, such as filename, foldername, createdby, modifiedby, createddate, modifieddate.
        /// </summary>
        private void AssociateSpecialFields()
        {
            // Check the mapping information populated with ListDetailsCache.
            if (_columnMappingSettings != null)
            {
                // Reused across every block and reset to null after each one, so a field found for
                // one setting can never be recorded under the next key.
                Field mappedColumn = null;
                // Every mapping sits inside one try block, so an exception in one setting skips
                // all the settings after it; entries already added remain in _MappedSystemFields.
                try
                {
                    // File Name
                    if (_columnMappingSettings.MetadataSettings.FileNameOption == NameOptions.Use
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.FileNameField(), _columnMappingSettings.MetadataSettings.FileName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // A block runs only when its option is Use or RetainExistingMapping and
                        // the chosen display name differs, ignoring case, from the system field's
                        // default name; a mapping to the default column is left out.
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FileName, XPlica.Exporting.XPlicaListManagement15.ListStrings.FileNameInternalName());
                        if (mappedColumn != null)
                        {
                            // Dictionary.Add throws on a duplicate key, so calling this method a
                            // second time on the same cache would throw at the first repeated key
                            // and, through the shared catch, skip the rest.
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.FileNameField(), mappedColumn);
                        }
                        mappedColumn = null;
                    }

                    //File Created Date
                    if (_columnMappingSettings.MetadataSettings.FileCreatedDateOptions == SystemDateUpdateOptions.Use
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.CreatedDateField(), _columnMappingSettings.MetadataSettings.FileCreatedDate, StringComparison.InvariantCultureIgnoreCase))
                    {

                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FileCreatedDate, XPlica.Exporting.XPlicaListManagement15.ListStrings.CreatedDateField());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.FileCreatedDateKey(), mappedColumn);
                        }
                        mappedColumn = null;
                    }

                    // File Modified Date
                    if (_columnMappingSettings.MetadataSettings.FileModifiedDateOptions == SystemDateUpdateOptions.Use
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.ModifiedDateField(), _columnMappingSettings.MetadataSettings.FileModifiedDate, StringComparison.InvariantCultureIgnoreCase))
                    {
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FileModifiedDate, XPlica.Exporting.XPlicaListManagement15.ListStrings.ModifiedDateField());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.FileModifiedDateKey(), mappedColumn);
                        }
                        mappedColumn = null;
                    }

                    // File created by
                    if (_columnMappingSettings.MetadataSettings.FileCreatedByOptions == SystemUserUpdateOptions.Use
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.CreatedByField(), _columnMappingSettings.MetadataSettings.FileCreatedBy, StringComparison.InvariantCultureIgnoreCase))
                    {
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FileCreatedBy, XPlica.Exporting.XPlicaListManagement15.ListStrings.CreatedByInternalName());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.CreatedByField(), mappedColumn);
                        }
                        mappedColumn = null;
                    }

                    // File modified by
                    if (_columnMappingSettings.MetadataSettings.FileModifiedByOptions == SystemUserUpdateOptions.Use
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.ModifiedByField(), _columnMappingSettings.MetadataSettings.FileModifiedBy, StringComparison.InvariantCultureIgnoreCase))
                    {
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FileModifiedBy, XPlica.Exporting.XPlicaListManagement15.ListStrings.ModifiedByInternalName());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.ModifiedByField(), mappedColumn);
                        }

                        mappedColumn = null;
                    }

                    // File Content Type
                    if (_columnMappingSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.RetainExistingMapping
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.ContentTypeField(), _columnMappingSettings.MetadataSettings.FileContentType, StringComparison.InvariantCultureIgnoreCase))
                    {
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FileContentType, XPlica.Exporting.XPlicaListManagement15.ListStrings.ContentTypeInternalName());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.ContentTypeField(), mappedColumn);
                        }
                        mappedColumn = null;
                    }

                    // File Check In Comment
                    if (_columnMappingSettings.MetadataSettings.CheckInCommentOption == CheckInCommentOptions.RetainExistingMapping
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.CheckInCommentField(), _columnMappingSettings.MetadataSettings.CheckInComments, StringComparison.InvariantCultureIgnoreCase))
                    {
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.CheckInComments, XPlica.Exporting.XPlicaListManagement15.ListStrings.CheckInCommentInternalName());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.CheckInCommentKey(), mappedColumn);
                        }
                        mappedColumn = null;
                    }

                    // Discussion Board Last Updated Date
                    if (_columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions == SystemDateUpdateOptions.Use
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.LastUpdatedDateField(), _columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // An empty internal name means any field with a matching display name
                        // qualifies, unless its internal name is itself empty.
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate, string.Empty);
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.LastUpdatedDateKey(), mappedColumn);
                        }
                        mappedColumn = null;

                    }

                    // Folder Name
                    if (_columnMappingSettings.MetadataSettings.FolderNameOption == NameOptions.Use
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.FileNameField(), _columnMappingSettings.MetadataSettings.FolderName, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // The folder name is compared against the file name field's default name
                        // and uses it as the excluded internal name, unlike the file block, which
                        // excludes FileNameInternalName.
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FolderName, XPlica.Exporting.XPlicaListManagement15.ListStrings.FileNameField());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.FolderNameKey(), mappedColumn);
                        }
                        mappedColumn = null;
                    }

                    // Folder Created Date
                    if (_columnMappingSettings.MetadataSettings.FolderCreatedDateOptions == SystemDateUpdateOptions.Use
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.CreatedDateField(), _columnMappingSettings.MetadataSettings.FolderCreatedDate, StringComparison.InvariantCultureIgnoreCase))
                    {
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FolderCreatedDate, XPlica.Exporting.XPlicaListManagement15.ListStrings.CreatedDateField());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.FolderCreatedDateKey(), mappedColumn);
                        }
                        mappedColumn = null;
                    }

                    // Folder Modified Date
                    if (_columnMappingSettings.MetadataSettings.FolderModifiedDateOptions == SystemDateUpdateOptions.Use
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.ModifiedDateField(), _columnMappingSettings.MetadataSettings.FolderModifiedDate, StringComparison.InvariantCultureIgnoreCase))
                    {
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FolderModifiedDate, XPlica.Exporting.XPlicaListManagement15.ListStrings.ModifiedDateField());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.FolderModifiedDateKey(), mappedColumn);
                        }
                        mappedColumn = null;
                    }

                    // Folder created by
                    if (_columnMappingSettings.MetadataSettings.FolderCreatedByOptions == SystemUserUpdateOptions.Use
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.CreatedByField(), _columnMappingSettings.MetadataSettings.FolderCreatedBy, StringComparison.InvariantCultureIgnoreCase))
                    {
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FolderCreatedBy, XPlica.Exporting.XPlicaListManagement15.ListStrings.CreatedByInternalName());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.FolderCreatedByKey(), mappedColumn);
                        }
                        mappedColumn = null;
                    }

                    // Folder modified by
                    if (_columnMappingSettings.MetadataSettings.FolderModifiedByOptions == SystemUserUpdateOptions.Use
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.ModifiedByField(), _columnMappingSettings.MetadataSettings.FolderModifiedBy, StringComparison.InvariantCultureIgnoreCase))
                    {
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FolderModifiedBy, XPlica.Exporting.XPlicaListManagement15.ListStrings.ModifiedByInternalName());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.FolderModifiedByKey(), mappedColumn);
                        }
                        mappedColumn = null;
                    }

                    // Folder Content Type
                    if (_columnMappingSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.RetainExistingMapping
                        && !string.Equals(XPlica.Exporting.XPlicaListManagement15.ListStrings.ContentTypeField(), _columnMappingSettings.MetadataSettings.FolderContentType, StringComparison.InvariantCultureIgnoreCase))
                    {
                        mappedColumn = MapFieldWithInternalName(_columnMappingSettings.MetadataSettings.FolderContentType, XPlica.Exporting.XPlicaListManagement15.ListStrings.ContentTypeInternalName());
                        if (mappedColumn != null)
                        {
                            _MappedSystemFields.Add(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.FolderContentTypeKey(), mappedColumn);
                        }
                        mappedColumn = null;
                    }
                }
                catch (Exception ex)
                {
                    // Only the message is logged and the exception is swallowed, so callers see
                    // only a partly filled mapping, never a failure.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.AssociateSpecialFieldsLabel(), Pelvera.XPlica.Exporting.XPlicaListManagement15.ListStrings.AssociateSpecialFieldsError(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Finds the source field with the given display name and a different internal name.
        /// </summary>
        /// <param name="fieldDisplayName">Display name of the field.</param>
        /// <returns></returns>
        private Field MapFieldWithInternalName(string fieldDisplayName, string internalName)
        {
            // Returns the last source field, in collection order, whose display name matches
            // ignoring case and whose internal name differs from internalName; returns null when
            // there is no such field.
            Field mappedField = null;
            // The name is compared with invariant culture and case ignored, so for example
            // "Created By" and "created by" both match.
            foreach (Field field in _sourceList.Fields.Cast<Field>().Where(field => string.Equals(field.DisplayName, fieldDisplayName, StringComparison.InvariantCultureIgnoreCase)))
            {
                // A field whose internal name equals the default is skipped, because that column
                // already holds the system value and mapping it adds nothing.
                if (!string.Equals(field.InternalName, internalName, StringComparison.InvariantCultureIgnoreCase))
                {
                    // There is no break, so when several fields share the display name the later
                    // one replaces the earlier.
                    mappedField = field;
                }
            }
            return mappedField;
        }

#if !MAIN_TASKRUNNERCORE
        /// <summary>
        /// The lists are disposed and nulled before the other references are cleared. Each list is
        /// checked for null, so a second Dispose call skips the lists and only clears references
        /// again.
        /// </summary>
        public void Dispose()
        {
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

            _destinationListUpdateFields = null;
            _destinationListChoiceUpdateFields = null;
            _sourceLibraryMetadataColumns = null;
            _externalSourceAssociatedFields = null;
            _usedContentTypes = null;
            // Runs on every Dispose call; whether repeating it is harmless depends on
            // UnmountLocalCaching itself.
            UnmountLocalCaching();
            _contentTypeField = null;
            _contentTypeIDField = null;//NOSONAR
        }
#endif
    }
}
