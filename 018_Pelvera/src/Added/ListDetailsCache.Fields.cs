// The fields, constructor and Dispose of ListDetailsCache (.DestinationFields, the main version's list cache), which no file of the first
// commit holds: typed from their uses in .DestinationFields and from the one call that creates the cache (TaskRunnerCore.ListsAndMetadataFiles). The
// constructor loads the task's column mapping and runs the associations .DestinationFields holds, in the order its comments give
// (taxonomy hidden-note fields, fixed-value fields, then the external source columns).
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;
using IContentTypeField = RemoteSiteModel.RemoteListField;
using ISourceList = RemoteSiteModel.SiteList;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    partial class ListDetailsCache
    {
        private ISourceList _sourceList;
        private ISourceList _destinationList;
        private TaskSettings _taskSettings;
        private MappingSettings _columnMappingSettings;
        private SOM.SPMetadataRemoteUpdater _x64Updater;
        private bool _isSiteMigration;
        private SPWeb _targetWeb;
        private TaskRunnerCore _taskRunnerCore;
        private bool _isTaskValidationRun;
        private bool _isSafeQueryExecutionStartedOnSourceList;
        private string _fieldErrorDescription = string.Empty;
        private IContentTypeField _contentTypeField;
        private IContentTypeField _contentTypeIDField;
        private Dictionary<string, IContentTypeField> _destinationListUpdateFields = new Dictionary<string, IContentTypeField>();
        private Dictionary<IContentTypeField, StringCollection> _destinationListChoiceUpdateFields = new Dictionary<IContentTypeField, StringCollection>();
        private Dictionary<IContentTypeField, LibraryMetadataColumn> _sourceLibraryMetadataColumns = new Dictionary<IContentTypeField, LibraryMetadataColumn>();
        private Dictionary<DataColumn, IContentTypeField> _externalSourceAssociatedFields = new Dictionary<DataColumn, IContentTypeField>();
        private Dictionary<IContentTypeField, DataColumn> _copyExternalSourceAssociatedFields = new Dictionary<IContentTypeField, DataColumn>();
        private Dictionary<IContentTypeField, MappingColumns> _specificValueFields = new Dictionary<IContentTypeField, MappingColumns>();
        private Dictionary<string, IContentTypeField> _MappedSystemFields = new Dictionary<string, IContentTypeField>();
        private List<DataColumn> _externalSourceAssociatedColumns = new List<DataColumn>();
        private Dictionary<IContentTypeField, IContentTypeField> _sourceListAssociatedFields = new Dictionary<IContentTypeField, IContentTypeField>();
        private List<string> _sourceListUnavailableFields = new List<string>();
        private List<string> _sourceListSystemFields = new List<string>();
        private Dictionary<string, ContentTypeSource> _usedContentTypes = new Dictionary<string, ContentTypeSource>();
        private List<IContentTypeField> _localLookupCachingFields = new List<IContentTypeField>();
        private List<IContentTypeField> _taxonomyHiddenNoteFields = new List<IContentTypeField>();
        // Cleared where the destination structure the migration needs could not be made (.SpecialFields's IsSourceStructureCreated).
        private bool _canProceedMigration = true;
        private Dictionary<ISourceList, IContentTypeField> _listWithLookupColumns = new Dictionary<ISourceList, IContentTypeField>();
        private Dictionary<IContentTypeField, StringCollection> _defaultChoiceFields = new Dictionary<IContentTypeField, StringCollection>();

        public ListDetailsCache(ISourceList sourceList, ISourceList destinationList, TaskSettings taskSettings,
            List<DataColumn> columns, SOM.SPMetadataRemoteUpdater x64Updater, bool isSiteMigration, SPWeb targetWeb,
            TaskRunnerCore taskRunnerCore, bool isTaskValidationRun)
        {
            _sourceList = sourceList;
            _destinationList = destinationList;
            _taskSettings = taskSettings;
            _x64Updater = x64Updater;
            _isSiteMigration = isSiteMigration;
            _targetWeb = destinationList != null ? destinationList.ParentWeb : targetWeb;
            _taskRunnerCore = taskRunnerCore;
            _isTaskValidationRun = isTaskValidationRun;
            _columnMappingSettings = MappingSettings.CreateInstance(_taskSettings.Lookup.ColumnMappingTemplate, false);
            if (_sourceList != null && _destinationList != null)
            {
                PrepareTaxonomyHiddenNoteFields();
                AssociateSpecificValueFields();
                PrepareExternalSourceAssociatedColumns(columns);
                AssociateSourceListViews();
            }
        }

        /// <summary>Keeps a copy of the choices of a destination choice field, once per field.</summary>
        private void AssociateDestinationListChoiceFields(IContentTypeField field)
        {
            try
            {
                string type = field.GetFieldTypeName();
                if (!_destinationListChoiceUpdateFields.ContainsKey(field) && (type == "Choice" || type == "MultiChoice"))
                {
                    StringCollection choices = new StringCollection();
                    foreach (string choice in field.GetChoices())
                    {
                        choices.Add(choice);
                    }
                    _destinationListChoiceUpdateFields.Add(field, choices);
                }
            }
            catch (Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.br.aey(), XPlicaListManagement15.br.agh(), ex.Message); }
        }

        public void Dispose()
        {
            _destinationListUpdateFields.Clear();
            _destinationListChoiceUpdateFields.Clear();
            _sourceLibraryMetadataColumns.Clear();
            _externalSourceAssociatedFields.Clear();
            _copyExternalSourceAssociatedFields.Clear();
            _specificValueFields.Clear();
            _MappedSystemFields.Clear();
            _externalSourceAssociatedColumns.Clear();
            _localLookupCachingFields.Clear();
            _taxonomyHiddenNoteFields.Clear();
            _sourceList = null;
            _destinationList = null;
        }
    }
}
