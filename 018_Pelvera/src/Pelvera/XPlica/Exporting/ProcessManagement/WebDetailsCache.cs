/*
 * Caches the source and destination webs for a migration task, and during construction copies the
 * source site columns that the destination lacks. The constructor first gathers taxonomy hidden
 * note fields. AssociateSourceWebFields then filters the task runner's unresolved site columns by
 * display name and by ID against the destination, applies the column export setting and the
 * per-column routing options, and collects their schema in an SPFieldCreator. That schema is
 * either added directly to the destination's field collection or sent through the x64 updater,
 * depending on the destination web type. Failures are reported to the TaskRunnerCore progress
 * tracker and collected in SiteFieldError. ResetCache clears the role, group and user collections,
 * and Dispose releases both webs.
 */
#region Namespaces

using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

using XPlicaListManagement = Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.SOM;

using Pelvera.Windows.Application.Logging;

using Pelvera.XPlica.Exporting.Model;
using Pelvera.SharePoint.Remoting;
using Microsoft.SharePoint.Client.Taxonomy;
using XPlicaUsersAndPermissionManagement = Pelvera.XPlica.Exporting.XPlicaListManagement;
#endregion Namespaces

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal partial class WebDetailsCache : IDisposable
    {
        #region Fields

        /// <summary>
        /// Supplies the column export option, the selected column names, the column creation
        /// template name and the permission settings.
        /// </summary>
        private TaskSettings _taskSettings;
        private List<string> _unavailableFields;
        private bool _isSiteMigration;
        /// <summary>
        /// Optional updater. When it is non-null and CanUpdateSystemMetadata is true, it allows
        /// column association, and it receives the converted column details when the destination
        /// web type is not above Export.
        /// </summary>
        private SPMetadataRemoteUpdater _x64Updater;
        private TaskRunnerCore _taskRunnerCore;
        /// <summary>
        /// Starts true. It gates the submission of the collected field schema and is exposed
        /// through IsSourceSiteColumnReplicated.
        /// </summary>
        private bool _canProceedFileMigration;
        /// <summary>
        /// Per-column routing template loaded from the task's template name and consulted for each
        /// field by GetColumnCreationOptions.
        /// </summary>
        private ColumnCreationOptionsmanager _columnCreationOptionsManager;
        /// <summary>
        /// Collects one message per failed site column, joined by AppendActionString.
        /// </summary>
        private string _siteFieldcreationError;

        #endregion Fields

        #region Constructors

        /// <summary>
        /// Stores both webs and the task context and starts every role, group, user and field cache
        /// empty. When the conditions below hold it runs column association at once, so the
        /// destination columns are already handled when construction returns.
        /// </summary>
        public WebDetailsCache(SPWeb sourceWeb,
                                SPWeb destinationWeb,
                                TaskSettings taskSettings,
                                SPMetadataRemoteUpdater x64Updater,
                                TaskRunnerCore taskRunnerCore,
                                bool isSiteMigration)
        {
            _taskSettings = taskSettings;
            _taskRunnerCore = taskRunnerCore;
            _sourceWeb = sourceWeb;
            _destinationWeb = destinationWeb;
            _isSiteMigration = isSiteMigration;
            _sourceWebUnavailableRoles = new List<SPRoleDefinition>();
            _destinationaWebUpdateRoles = new Dictionary<SPRoleDefinition, SPRoleDefinition>();
            _destinationCreateRoles = new List<SPRoleDefinition>();
            _sourceWebUnavailableGroups = new List<SPGroup>();
            _destinationaWebUpdateGroups = new Dictionary<SPGroup, SPGroup>();
            _destinationCreateGroups = new List<SPGroup>();
            _destinationUpdateUsers = new List<SharePointUser>();
            _destinationCreateUsers = new List<SharePointUser>();
            _x64Updater = x64Updater;
            _canProceedFileMigration = true;

            _taxonomyHiddenNoteFields = new List<SPField>();

            _taxonomyHiddenNoteFields = new List<SPField>();

            _unavailableFields = new List<string>();

            // GetColumnCreationOptions checks the resulting manager for null before using it.
            _columnCreationOptionsManager = ColumnCreationOptionsmanager.CreateInstance
                                                    (_taskSettings.Lookup.ColumnCreationOptionTemplateName, false);

            // Starts empty so that AppendActionString adds no leading separator before the first
            // failure.
            _siteFieldcreationError = string.Empty;

            SPPermissionSettings.PermissionOption permissionOption = _taskSettings.PermissionSettings.option;

            // Prepare cache - if export or import - and migration modified
            if (_sourceWeb.WebType >= WebType.Export)
            {
                // Association needs a way to write to the destination: either an x64 updater that
                // can update system metadata, or a destination web type above Export. These are
                // the same two cases that build the SPFieldCreator in AssociateSourceWebFields.
                if ((_x64Updater != null && _x64Updater.CanUpdateSystemMetadata) || (_destinationWeb.WebType > WebType.Export))
                {
                    if (_taskSettings.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.DoNotExport)
                    {
                        // The order matters: the hidden note field list must be filled before
                        // association, because AssociateSourceWebFields skips every column found
                        // in it.
                        PrepareTaxonomyHiddenNoteFields();
                        AssociateSourceWebFields();
                    }
                }
            }
        }
        #endregion Constructors

        #region Public Methods

        /// <summary>
        /// All The cache should be reset , while once import process is complete
        /// </summary>
        public void ResetCache()
        {
            // Replaces the six create and update collections with new empty ones instead of
            // clearing them, so a caller still holding an old collection keeps its contents. The
            // source-side unavailable role and group lists and SiteFieldError are left unchanged.
            try
            {
                _destinationCreateGroups = new List<SPGroup>();
                _destinationCreateUsers = new List<SharePointUser>();
                _destinationCreateRoles = new List<SPRoleDefinition>();
                _destinationaWebUpdateGroups = new Dictionary<SPGroup, SPGroup>();
                _destinationaWebUpdateRoles = new Dictionary<SPRoleDefinition, SPRoleDefinition>();
                _destinationUpdateUsers = new List<SharePointUser>();
            }
            catch (Exception ex)
            {
                // Errors are logged and not rethrown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageFile.XML_Error, LanguageFile.Exception_ResetCache, ex.Message);
            }

        }

        #endregion Public Methods

        #region Private Methods

        /// <summary>
        /// Find the site column for destination using same web Id
        /// and associate site columns on source - destination
        /// </summary>
        private void AssociateSourceWebFields()
        {
            // Term set information is fetched only when the destination web type is above Import;
            // otherwise SPFieldCreator receives null terms.
            List<TaxonomyDetails> terms = null;
            // Both branches build the same SPFieldCreator. If neither condition holds,
            // _fieldsToCreate keeps its earlier value, and when it is null the unresolved columns
            // end in the failure branch below.
            if ((_x64Updater != null && _x64Updater.CanUpdateSystemMetadata))
            {
                if (_destinationWeb.WebType  > WebType.Import)
                {
                    terms = _taskRunnerCore.GetTermSetInformation(_destinationWeb);
                }
                _fieldsToCreate = new SPFieldCreator(_sourceWeb, _destinationWeb,  null, terms);

            }
            else if (_destinationWeb.WebType > WebType.Export)
            {
                if (_destinationWeb.WebType  > WebType.Import)
                {
                    terms = _taskRunnerCore.GetTermSetInformation(_destinationWeb);
                }
                _fieldsToCreate = new SPFieldCreator(_sourceWeb, _destinationWeb, null, terms);

            }
            XElement fields = null;
            try
            {
                // Marks the cross-checking stage in the runner UI before any column work starts.
                _taskRunnerCore.ActionTime = DateTime.Now;
                _taskRunnerCore.ActionName = LanguageFile.Stage_CrossCheckingColumns;
                _taskRunnerCore.UpdateRunnerUI(LanguageFile.Stage_CrossCheckingColumns, _taskRunnerCore._index, TaskRunnerCore.UIUpdateState.Migration);
                IEnumerable<SPField> UnresolvedSiteColumns = null;
                bool fieldAdditioncheck = false;
                // First pass: keeps unresolved source columns whose display name, upper-cased with
                // the invariant culture, matches no visible destination field. Hidden destination
                // fields are ignored here; for example, a source "Region" is dropped when the
                // destination has a visible "REGION". These queries are deferred and run again on
                // each Count() and enumeration.
                var columnswithpattern = from sfield in _taskRunnerCore.UnresolvedSiteColumns.Cast<SPField>()
                                         let destinationfieldcoll = from dfield in _destinationWeb.Fields.Cast<SPField>()
                                                                    where ((!dfield.Hidden))
                                                                    select dfield.DisplayName.ToUpperInvariant()
                                         where !destinationfieldcoll.Contains(sfield.DisplayName.ToUpperInvariant())
                                         select sfield;
                // When the name pass leaves candidates, a second pass drops those whose ID matches
                // any destination field, hidden or not. When it leaves none, the empty result is
                // used as it is.
                if (columnswithpattern.Count() > 0)
                {
                    UnresolvedSiteColumns = from sfield in columnswithpattern.Cast<SPField>()
                                            let destinationfieldcoll = from dfield in _destinationWeb.Fields.Cast<SPField>()

                                                                       select dfield.ID
                                            where !destinationfieldcoll.Contains(sfield.ID)
                                            select sfield;
                }
                else
                {
                    UnresolvedSiteColumns = columnswithpattern;
                }

                if (UnresolvedSiteColumns.Count() > 0)
                {
                    if (_fieldsToCreate != null)
                    {
                        // Each surviving column is checked against the export setting, the hidden
                        // note list and the deleted type before its schema is added.
                        foreach (SPField sField in UnresolvedSiteColumns)
                        {
                            #region "Column (Source Site Column) Exportion exceptions based on Settings at the start of Task Migration"

                            // fieldAdditioncheck is declared outside the loop, so an option that
                            // matches none of these branches keeps the previous column's value,
                            // which is false before the first column.
                            if (_taskSettings.Metadata.ExportSharePointColumns == ExportSharePointColumnsOptions.ExportAllUserDefined)
                                fieldAdditioncheck = true;

                            else if (_taskSettings.Metadata.ExportSharePointColumns == ExportSharePointColumnsOptions.DoNotExportExcludedColumns)
                            {
                                // Excluded-columns mode includes a column unless its display name
                                // equals a trimmed entry of Columns, ignoring case; for example,
                                // the entry " Status " excludes a column named "STATUS".
                                fieldAdditioncheck = true;
                                foreach (string siteColumn in _taskSettings.Metadata.Columns)
                                {

                                    if (string.Equals(sField.DisplayName, siteColumn.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        fieldAdditioncheck = false;
                                        break;
                                    }
                                }
                            }

                            else if (_taskSettings.Metadata.ExportSharePointColumns == ExportSharePointColumnsOptions.ExportSelected)
                            {
                                // Selected mode works the other way round: it excludes a column
                                // unless its display name equals a trimmed entry.
                                fieldAdditioncheck = false;
                                foreach (string siteColumn in _taskSettings.Metadata.Columns)
                                {
                                    if (string.Equals(sField.DisplayName, siteColumn.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        fieldAdditioncheck = true;
                                        break;
                                    }
                                }
                            }
                            #endregion "Columns Exportion exceptions based on Settings at the start of Task Migration"
                            if (fieldAdditioncheck)
                            {
                                // Taxonomy hidden note fields gathered by
                                // PrepareTaxonomyHiddenNoteFields are never copied. Columns whose
                                // type equals WEBLIST_DELETE_VALUE, compared ignoring case, are
                                // skipped as well.
                                if (!_taxonomyHiddenNoteFields.Contains(sField))
                                {
                                    if (!string.Equals(sField.Type, LanguageFile.WEBLIST_DELETE_VALUE, StringComparison.InvariantCultureIgnoreCase))
                                    {

                                    string issue = string.Empty;

                                    // Runs just before this column's schema is added. When a
                                    // template is configured it resets the routing properties on
                                    // the shared _fieldsToCreate and sets them for this column, so
                                    // one column's routing does not carry over to the next.
                                    GetColumnCreationOptions(sField);

                                    // Success is reported by the return value. On failure, the
                                    // text left in issue becomes the action remarks.
                                    if (_fieldsToCreate.AddSiteFieldSchema(sField, ref issue))
                                    {
                                        _taskRunnerCore.Actionstatus = LanguageFile.Stage_CreatingSiteColumn + sField.DisplayName + LanguageFile.SucceededStatus;
                                        _taskRunnerCore.ActionRemarks = "";
                                        _taskRunnerCore.ActionResult = (int)LogStatus.Successful;
                                        _taskRunnerCore.TrackImportProcess();
                                    }
                                    else
                                    {
                                        _taskRunnerCore.ActionResult = (int)LogStatus.Failed;
                                        _taskRunnerCore.Actionstatus = LanguageFile.ImportIssueFileNameTag + sField.DisplayName + LanguageFile.FailedStatus;
                                        _taskRunnerCore.ActionRemarks = issue;
                                        // The remarks keep the bare issue text, while the copy
                                        // added to SiteFieldError is prefixed with the tag, the
                                        // column name and the creation failure text.
                                        issue = LanguageFile.ImportIssueFileNameTag + sField.DisplayName + LanguageFile.FailedStatusCreationError + issue;

                                        _siteFieldcreationError = AppendActionString(_siteFieldcreationError, issue);
                                        if (!_isSiteMigration)
                                        {
                                            _canProceedFileMigration = true;
                                        }
                                        _taskRunnerCore.TrackImportProcess();
                                    }
                                }
                            }


                        }
                    }
                          
                        // Drops the deferred query once every candidate has been processed.
                        UnresolvedSiteColumns = null;
                    }
                    else
                    {
                        // No SPFieldCreator exists, so the unresolved columns are reported as a
                        // single failed action instead of being created.
                        _taskRunnerCore.ActionResult = (int)LogStatus.Failed;
                        _taskRunnerCore.Actionstatus = LanguageFile.FileRemarkSettingCreationMeta;
                        _taskRunnerCore.ActionRemarks = LanguageFile.FileRemarkSettingCreationMetaDetails;
                        _canProceedFileMigration = true;
                        _taskRunnerCore.TrackImportProcess();
                    }
                }
                // The collected schema is submitted once for all accepted columns, not column by
                // column, and nothing is sent when it has no elements.
                if (_fieldsToCreate != null && _fieldsToCreate.FieldCollectionSchema != null && _canProceedFileMigration)
                {
                    fields = _fieldsToCreate.FieldCollectionSchema;

                    if (fields.Elements().Count() > 0)
                    {
                        if (_destinationWeb.WebType > WebType.Export)
                        {
                            // When the destination type is above Export, the schema is converted
                            // by GenerateSOMSchema and added directly. Any returned strings are
                            // joined without a separator into one log entry.
                            string[] result = _destinationWeb.Fields.AddFieldAsXml(_fieldsToCreate.GenerateSOMSchema(fields).ToList(), _destinationWeb);

                            if (result != null && result.Count() > 0)
                            {
                                string excMessage = string.Empty;
                                foreach (string exception in result)
                                {
                                    excMessage += exception;
                                }
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageFile.XML_Error, LanguageFile.Stage_CrossCheckSiteColumns, new object[] { LanguageFile.ColumnCreation_ExceptionLog, excMessage });
                            }
                        }
                        else
                        {
                            // Otherwise the columns go through the x64 updater. If _fieldsToCreate
                            // was built above while the destination is not above Export, it came
                            // from the first branch, which requires _x64Updater to be non-null.
                            XPlicaListManagement12.ColumnDetails[] externalFields = ConvertXPlicaColumnDetails(_fieldsToCreate.GenerateSOMSchemaSite(fields));

                            if (externalFields.Count() > 0)
                            {
                                _x64Updater.CreateSiteColumn(externalFields);
                            }
                        }
                    }
                }

            }

            catch (Exception ex)
            {
                // Any exception stops the remaining steps and is only logged, so the constructor
                // still completes.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageFile.XML_Error, LanguageFile.Stage_CrossCheckSiteColumns, new object[] { LanguageFile.ColumnCreation_ExceptionLog, ex.Message });
            }

        }

        /// <summary>
        /// Appends the error string to the sourceremarks and returns as string
        /// </summary>
        /// <param name="sourceRemarks"></param>
        /// <param name="newRemarks"></param>
        /// <returns></returns>
        private string AppendActionString(string sourceRemarks, string newRemarks)
        {
            // A separator is added only between existing text and the new text, and not when the
            // existing text already ends with ImportIssueSeperatorTag. Example: "" and "X" give
            // "X"; "A" and "B" give "A", then the separator, then "B".
            string remarks = sourceRemarks;
            if (remarks != string.Empty && !remarks.EndsWith(LanguageFile.ImportIssueSeperatorTag))
            {
                remarks = remarks + LanguageFile.UrlMatchingLogSeperator;
            }
            remarks = remarks + newRemarks;
            return remarks;

        }

        /// <summary>
        /// GetColumnCreationOptions
        /// </summary>
        /// <param name="sourceField"></param>
        private void GetColumnCreationOptions(SPField sourceField)
        {
            try
            {
                // Routing applies only when a manager exists and the task names a template.
                // Otherwise the creator's routing properties are left as they are.
                if (_columnCreationOptionsManager != null && _taskSettings.Lookup.ColumnCreationOptionTemplateName != string.Empty)
                {
                    // Clears every routing target first because the same _fieldsToCreate serves
                    // every column in the loop. A column with no matching option must not inherit
                    // the previous column's targets.
                    _fieldsToCreate.RouteExistingMetadataField = false;
                    _fieldsToCreate.TargetFieldName = string.Empty;
                    _fieldsToCreate.TargetTaxonomyGroup = string.Empty;
                    _fieldsToCreate.TargetTaxonomystore = string.Empty;
                    _fieldsToCreate.TargetTaxonomyTermset = string.Empty;
                    _fieldsToCreate.ExternalContentType = string.Empty;
                    _fieldsToCreate.TargetList = string.Empty;

                    //only when the source column is lookup, managed meta data or external data column the option is considered.
                    switch (sourceField.Type)
                    {
                        // Both lookup types search for options whose sourceType is LookupColumn
                        // and whose sourceColumn equals the display name, ignoring case; the first
                        // match wins. Because these are case labels, the LanguageFile members must
                        // be constants.
                        case LanguageFile.LookupColumn:
                        case LanguageFile.LookupMulticolumn:
                            //Routing based on the Column Options created.
                            IEnumerable<ColumnOptions> columnLookupRoute = _columnCreationOptionsManager.columnOption.columns.Where(options => string.Equals(options.sourceColumn, sourceField.DisplayName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(options.sourceType, LanguageFile.LookupColumn, StringComparison.InvariantCultureIgnoreCase));
                            if (columnLookupRoute.Any())
                            {
                                ColumnOptions fieldLookupRoute = columnLookupRoute.First();
                                if (fieldLookupRoute != null)
                                {
                                    _fieldsToCreate.RouteExistingMetadataField = true;
                                    _fieldsToCreate.TargetFieldName = fieldLookupRoute.TargetValue;
                                    _fieldsToCreate.TargetList = fieldLookupRoute.TargetLookupList;
                                }
                            }
                            break;
                        // Single and multi managed metadata columns both match options of
                        // sourceType MMDColumn and route to that option's term set, term store and
                        // term group.
                        case LanguageFile.MMDColumn:
                        case LanguageFile.MMDMultiColumn:
                            IEnumerable<ColumnOptions> columnMMDRoute = _columnCreationOptionsManager.columnOption.columns.Where(taxoptions => string.Equals(taxoptions.sourceColumn, sourceField.DisplayName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(taxoptions.sourceType, LanguageFile.MMDColumn, StringComparison.InvariantCultureIgnoreCase));
                            if (columnMMDRoute.Any())
                            {
                                ColumnOptions fieldMMDRoute = columnMMDRoute.First();
                                if (fieldMMDRoute != null)
                                {
                                    _fieldsToCreate.RouteExistingMetadataField = true;
                                    _fieldsToCreate.TargetTaxonomyTermset = fieldMMDRoute.TargetValue;
                                    _fieldsToCreate.TargetTaxonomystore = fieldMMDRoute.TargetTermStoreName;
                                    _fieldsToCreate.TargetTaxonomyGroup = fieldMMDRoute.TargetTermGroup;
                                }
                            }
                            break;
                        // Business data columns match options of sourceType ExternalDataColumn and
                        // route to a target field and an external content type.
                        case LanguageFile.BusinessData:
                            IEnumerable<ColumnOptions> columnBDCRoute = _columnCreationOptionsManager.columnOption.columns.Where(extoptions => string.Equals(extoptions.sourceColumn, sourceField.DisplayName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(extoptions.sourceType, LanguageFile.ExternalDataColumn, StringComparison.InvariantCultureIgnoreCase));

                            if (columnBDCRoute.Any())
                            {
                                ColumnOptions fieldBDCRoute = columnBDCRoute.First();

                                if (fieldBDCRoute != null)
                                {
                                    _fieldsToCreate.RouteExistingMetadataField = true;
                                    _fieldsToCreate.TargetFieldName = fieldBDCRoute.TargetValue; ;
                                    _fieldsToCreate.ExternalContentType = fieldBDCRoute.TargetExternalContentType;
                                }
                            }
                            break;
                        default:
                            // Every other column type is created as a new column with no routing.
                            _fieldsToCreate.RouteExistingMetadataField = false;
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                // The field's display name is logged with the error. Routing properties that were
                // already reset above stay reset.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageFile.XML_Error, LanguageFile.Exception_FindColumnRouting, new object[] { sourceField.DisplayName, ex.Message });

            }
        }

        /// <summary>
        /// Maps each external content type detail to an ExternalDetails with the same entity name,
        /// namespace, system instance and secondary fields, keeping the input order. A null array
        /// gives an empty list.
        /// </summary>
        private List<ExternalDetails> ConvertExternalContentTypeDetails(XPlicaListManagement14.ExternalContentTypeDetails[] externalContentTypeDetails)
        {
            List<ExternalDetails> finalExternalCt = new List<ExternalDetails>();

            if (externalContentTypeDetails != null)
            {
                foreach (XPlicaListManagement14.ExternalContentTypeDetails sourceExternalCT in externalContentTypeDetails)
                {
                    ExternalDetails destexternalCt = new ExternalDetails();
                    destexternalCt.EntityName = sourceExternalCT.EntityName;
                    destexternalCt.EntityNamespace = sourceExternalCT.EntityNameSpace;
                    destexternalCt.SystemInsance = sourceExternalCT.SystemInstance;
                    destexternalCt.SecondaryFields = sourceExternalCT.SecondaryFields;
                    finalExternalCt.Add(destexternalCt);
                }
            }

            return finalExternalCt;
        }
        /// <summary>
        /// Copies each item's schema, default view and content type into a new array of the same
        /// length and order.
        /// </summary>
        private XPlicaListManagement12.ColumnDetails[] ConvertXPlicaColumnDetails(ColumnDetails[] inputList)
        {
            XPlicaListManagement12.ColumnDetails[] values = new XPlicaListManagement12.ColumnDetails[inputList.Length];
            int count = 0;
            if (inputList != null)
            {
                foreach (ColumnDetails item in inputList)
                {
                    XPlicaListManagement12.ColumnDetails columnDetails = new XPlicaListManagement12.ColumnDetails();
                    columnDetails.FieldSchema = item.Schema;
                    columnDetails.DefaultView = item.DefaultView;
                    columnDetails.ContentType = item.ContentType;
                    values[count] = columnDetails;
                    count = count + 1;

                }
            }
            return values;
        }
        /// <summary>
        /// PrepareTaxonomyHiddenNoteFields
        /// </summary>
        private void PrepareTaxonomyHiddenNoteFields()
        {
            // Temporary list of candidate fields of type FIELD_HIDDEN_NOTES_TYPE from both webs;
            // it is emptied in finally.
            List<SPField> webfieldsList = new List<SPField>();

            try
            {
                foreach (SPField field in _sourceWeb.Fields)
                {
                    if (field.Type == LanguageFile.FIELD_HIDDEN_NOTES_TYPE)
                    {
                        webfieldsList.Add(field);
                    }
                }

                foreach (SPField field in _destinationWeb.Fields)
                {
                    if (field.Type == LanguageFile.FIELD_HIDDEN_NOTES_TYPE)
                    {
                        webfieldsList.Add(field);
                    }
                }

                // A candidate is kept when any field in either web names it through
                // TaxonomyHiddenFieldID. It is added once for each such referring field, so the
                // result can hold duplicates. AssociateSourceWebFields only tests membership,
                // which duplicates do not change.
                foreach (SPField webField in webfieldsList)
                {
                    foreach (SPField field in _sourceWeb.Fields)
                    {
                        if (webField.ID == field.TaxonomyHiddenFieldID)
                        {
                            _taxonomyHiddenNoteFields.Add(webField);
                        }
                    }

                    foreach (SPField field in _destinationWeb.Fields)
                    {
                        if (webField.ID == field.TaxonomyHiddenFieldID)
                        {
                            _taxonomyHiddenNoteFields.Add(webField);
                        }
                    }
                }

                // The fields named by Taxonomy_DisplayValue and Taxonomy_Keyword in each web are
                // added as well when the lookup returns one.
                SPField sourceTaxFieldDisplayValue = _sourceWeb.Fields[LanguageFile.Taxonomy_DisplayValue];
                if (sourceTaxFieldDisplayValue != null)
                {
                    _taxonomyHiddenNoteFields.Add(sourceTaxFieldDisplayValue);
                }

                SPField sourceTaxField = _sourceWeb.Fields[LanguageFile.Taxonomy_Keyword];
                if (sourceTaxField != null)
                {
                    _taxonomyHiddenNoteFields.Add(sourceTaxField);
                }


                SPField destTaxFieldDisplayValue = _destinationWeb.Fields[LanguageFile.Taxonomy_DisplayValue];
                if (destTaxFieldDisplayValue != null)
                {
                    _taxonomyHiddenNoteFields.Add(destTaxFieldDisplayValue);

                }

                SPField destTaxField = _destinationWeb.Fields[LanguageFile.Taxonomy_Keyword];
                if (destTaxField != null)
                {
                    _taxonomyHiddenNoteFields.Add(destTaxField);
                }
            }
            catch (Exception ex)
            {
                // A failure keeps whatever was added before it. Association still runs afterwards
                // and skips only those fields.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageFile.XML_Error, LanguageFile.Stage_PrepareTaxonomyHiddenNoteFields, ex.Message);
            }
            finally
            {
                webfieldsList.Clear();
                webfieldsList = null;
            }
        }

        #endregion Private Methods

        #region Public Properties

        /// <summary>
        /// Returns whether Source Web columns are replicated or not in destination
        /// </summary>
        public bool IsSourceSiteColumnReplicated
        {
            // Returns the same flag that gates the schema submission in AssociateSourceWebFields.
            get { return _canProceedFileMigration; }
        }

        /// <summary>
        /// Returns the errors raised while creating site columns
        /// </summary>
        public string SiteFieldError
        {
            // Empty when no column failed. ResetCache does not clear it.
            get { return _siteFieldcreationError; }
        }
        #endregion Public Properties

        #region IDisposable Members

        /// <summary>
        /// Disposes both webs given to the constructor, so callers must not use them afterwards.
        /// The fields are set to null so that a second call does nothing.
        /// </summary>
        public void Dispose()
        {
            if (_sourceWeb != null)
            {
                _sourceWeb.Dispose();
                _sourceWeb = null;
            }
            if (_destinationWeb != null)
            {
                _destinationWeb.Dispose();
                _destinationWeb = null;
            }
        }
        #endregion IDisposable Members


    }
}
