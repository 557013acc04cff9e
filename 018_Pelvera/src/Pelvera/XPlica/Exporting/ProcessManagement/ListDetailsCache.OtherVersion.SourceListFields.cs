/*
 * Works out which source-list fields are linked to the destination list during an export, and
 * creates columns on the destination from the field schema. It first builds _fieldstoCreate from
 * the source and destination lists, adding external content type and term set details only when
 * the updater and the web version allow. It then syncs the destination fields and lets the
 * ExportSharePointColumns setting decide how fields are picked; each picked field is recorded in
 * _sourceListAssociatedFields and passed to GetAssociatableField. Site columns are associated and
 * schema columns created next, with failures added to _fieldErrorDescription and a proceed flag
 * cleared. AssociateSourceListDefaultFields runs last, and exceptions are logged rather than
 * rethrown.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using Microsoft.SharePoint.Client;
using Pelvera.Common.SOM;
using Pelvera.DMS;
using Pelvera.Domain.Metadata;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Common;
using Pelvera.XPlica.Exporting.ExportEngineRemoting;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Remoting;
using Pelvera.XPlica.Exporting.SharePoint;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Remoting;
using Pelvera.Domain;
using Pelvera.Domain.User;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using DocumentFormat.OpenXml.Drawing;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using DocumentFormat.OpenXml.CustomProperties;
using XPlicaVariantType = Pelvera.XPlica.Common.XPlicaVariantType;
using XPlicaVariant = Pelvera.XPlica.Common.XPlicaVariant;
using DocumentFormat.OpenXml.Wordprocessing;
using Pelvera.XPlica.Exporting.XPlicaListManagement;
using Pelvera.AD.Client;
using Pelvera.DMS.SharePoint;
using TaskRunnerEngine = Pelvera.XPlica.Remoting.TaskRunnerEngine;
using DataConnectionTypes = Pelvera.XPlica.Remoting.DataConnectionTypes;
using Pelvera.XPlica.ProcessManagement.RulesAndOptionsSchemaTableAdapters;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client.WorkflowServices;
using JsonData = Pelvera.XPlica.Remoting.JsonData;
using System.Web.Services.Protocols; 
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal partial class ListDetailsCache : IDisposable
    {
        /// <summary>
        /// Reads _sourceList, _targetWeb, _taskSettings and _taskRunnerCore without null checks, so
        /// these must be set before the call. _destinationList is tested for null only inside the
        /// per-field loops. Shared state is changed as it goes: _sourceListAssociatedFields,
        /// _fieldErrorDescription, the proceed flags and the progress properties of
        /// _taskRunnerCore.
        /// </summary>
        private void AssociateSourceListFields()
        {
            // Holds the latest GetAssociatableField result. Only the ExportSelected option reads
            // it, to stop scanning the source fields once one field has been associated for the
            // current column.
            XPlicaFieldDetails associateField = null;
            // Both lists stay null unless fetched below, and are then passed to XPlicaFields as
            // null.
            List<XPlicaExternalContentTypeDetails> externalContentTypeDetails = null;
            List<XPlicaTermSetDetails> termSetDetails = null;
            // The query is deferred and runs only at the Count() check inside the updater branch.
            // It compares StaticName with == (ordinal, case-sensitive) against the br.km() value
            // and tests whether any source field matches.
            var fileResultManagedMetaData = from XPlicaFieldDetails field in _sourceList.Fields.Cast<XPlicaFieldDetails>()
                                            where field.StaticName == Pelvera.XPlica.Exporting.XPlicaListManagement15.br.km()
                                            select field.SingleValuedDisplayName;

            // Worked cases: with an updater that can update system metadata and MajorVersion 3,
            // both external content types and term sets may be fetched. Without such an updater
            // and at MajorVersion 2, neither is fetched and both stay null. Without one at
            // MajorVersion 1, _fieldstoCreate is not assigned at all.
            if (_x64Updater != null && _x64Updater.CanUpdateSystemMetadata)
            {
                // External content type details are fetched only when the source list has at least
                // one field with the matching StaticName. Otherwise the value is set to null
                // explicitly.
                if (fileResultManagedMetaData.Count() > 0)
                {
                   
                    externalContentTypeDetails = ConvertExternalContentTypeDetails(_x64Updater.GetExternalContentTypesDetails());
                }
                else
                {
                    externalContentTypeDetails = null;
                }
                // Term set information is requested only for MajorVersion above 2. At version 2
                // termSetDetails stays null and XPlicaFields is still built.
                if ((int)_targetWeb.Version.MajorVersion > 2)
                {
                    termSetDetails = _taskRunnerCore.GetTermSetInformation(_targetWeb);
                }
                _fieldstoCreate = new XPlicaFields(_sourceList, _destinationList, externalContentTypeDetails, termSetDetails, _targetWeb);
            }
            else if ((int)_targetWeb.Version.MajorVersion > 1)
            {
                if ((int)_targetWeb.Version.MajorVersion > 2)
                {
                    termSetDetails = _taskRunnerCore.GetTermSetInformation(_targetWeb);
                }
                _fieldstoCreate = new XPlicaFields(_sourceList, _destinationList, externalContentTypeDetails, termSetDetails, _targetWeb);
            }
            // Runs once, before the option switch, so every destination-side check and column
            // creation below comes after this sync.
            _destinationList.XPlicaSPListManager.SyncFields(); 
            // Assigned only inside the gated blocks, from _fieldstoCreate.FieldCollectionSchema,
            // just before its child elements are counted.
            System.Xml.Linq.XElement fieldCollectionSchemaRoot = null;
            try
            {
                // A value matching none of the three cases does nothing here, and
                // AssociateSourceListDefaultFields still runs afterwards.
                switch (_taskSettings.Metadata.ExportSharePointColumns)
                {
                    // The whole option sits in one try, so an exception after the per-field loop
                    // ends this option only. The break is still reached and the default-field step
                    // still runs.
                    case ExportSharePointColumnsOptions.ExportAllUserDefined:
                       
                        try
                        {
                            // Each field has its own try, so one failing field is logged and the
                            // scan moves on to the next.
                            foreach (XPlicaFieldDetails sourceSchemaField in _sourceList.Fields)
                            {
                                try
                                {
                                    // For document libraries only, a field whose type matches none
                                    // of the 18 listed type names (compared case-insensitively) is
                                    // skipped before any progress is reported. For other list
                                    // templates every field goes on to the checks below.
                                    if (_sourceList.TemplateType == (int)XPlicaListTemplateType.DocumentLibrary && 
                                        (!string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aht(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ahu(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ahv(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aha(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ahw(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ahx(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ahy(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ahz(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aia(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aib(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aic(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aid(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aie(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aif(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aig(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aih(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aii(), StringComparison.InvariantCultureIgnoreCase)
                                        && !string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aij(), StringComparison.InvariantCultureIgnoreCase)))
                                        continue;

                                    // Reset per field so a result from an earlier field does not
                                    // carry over.
                                    associateField = null;
                                    // The progress fields are filled and the UI updated with the
                                    // composed action text. ActionName is then replaced with the
                                    // br.aim() value, which stays in place after this field's
                                    // processing.
                                    _taskRunnerCore.ActionTime = DateTime.Now;
                                    _taskRunnerCore.ActionSource = _sourceList.XPlicaSPListIdentifier;
                                    _taskRunnerCore.ActionName = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aik() + sourceSchemaField.SingleValuedDisplayName + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ail();
                                    _taskRunnerCore.ActionSourceItemName = sourceSchemaField.SingleValuedDisplayName;
                                    _taskRunnerCore.UpdateRunnerUI(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aik() + sourceSchemaField.SingleValuedDisplayName + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ail(), _taskRunnerCore._index, TaskRunnerCore.UIUpdateState.Migration);
                                    _taskRunnerCore.ActionName = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aim();
                                    // With no destination list, the web identifier becomes the
                                    // action destination. In that case the association check below
                                    // is skipped, so the field is only reported in progress.
                                    if (_destinationList != null)
                                    {
                                        _taskRunnerCore._actionDestination = _destinationList.XPlicaSPListIdentifier;
                                    }
                                    else
                                    {
                                        _taskRunnerCore._actionDestination = _targetWeb.XPlicaSPWebIdentifier;
                                    }
                                    // Both skips come after the progress update, so skipped fields
                                    // still appear in the runner UI.
                                    if (TaxHTFields.Contains(sourceSchemaField))
                                    {
                                        continue;
                                    }
                                    if (IsSpecialField(sourceSchemaField))
                                    {
                                        continue;
                                    }
                                    // A field is associated only if a destination list exists and
                                    // the field falls into at least one of the seven listed
                                    // categories. A field in none of them is left alone by this
                                    // loop.
                                    if (_destinationList != null && 
                                        (IsCommunityField(sourceSchemaField) ||
                                        sourceSchemaField.IsCommunityReadOnlyField() ||
                                        sourceSchemaField.IsDefaultColumn() ||
                                        IsFieldUsedInMapping(sourceSchemaField) ||
                                        IsCalculatedField(sourceSchemaField) ||
                                        IsDataConnectionField(sourceSchemaField) ||
                                        IsDiscussionBoardField(sourceSchemaField)))
                                    {
                                        if (string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.afr(), StringComparison.InvariantCultureIgnoreCase) && _destinationList.TemplateType == (int)XPlicaListTemplateType.IssueTracking)
                                        {
                                            //No internal name match required when the discussion list creating in a issue tracking library should not be created as unavailable field.
                                            continue;
                                        }
                                        if (string.Equals(sourceSchemaField.StaticName, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ain(), StringComparison.InvariantCultureIgnoreCase) || IsLookupSecondary(sourceSchemaField))
                                        {
                                            //To bypass the "BaseName" and "LookupMulti_x003a_" field error when creating a calculated field(where content type field dependency also exists) with the same name.
                                           continue;
                                        }
                                    
                                        // Both the display name and the static name must match for
                                        // the field to be skipped. A field matching only one of
                                        // them goes on.
                                        if (sourceSchemaField.SingleValuedDisplayName.Equals(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.acj(), StringComparison.InvariantCultureIgnoreCase) && sourceSchemaField.StaticName.Equals(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.kh(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            continue;
                                        }
                                        if (sourceSchemaField.FieldType.Equals(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aci(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            //ContentType field is not allowed as Unavailable field.
                                            if (sourceSchemaField.ParentList.TemplateType == 880)
                                            {
                                                // The ContainsKey guard keeps one entry per field,
                                                // so a field already recorded is not added a second
                                                // time.
                                                if (!_sourceListAssociatedFields.ContainsKey(sourceSchemaField))
                                                {
                                                    _sourceListAssociatedFields.Add(sourceSchemaField, null);
                                                }
                                                // Content type fields are associated only when their
                                                // parent list has template type 880. For any other
                                                // template the field is skipped without being
                                                // recorded.
                                                associateField = GetAssociatableField(sourceSchemaField, ColumnType.Ordinary);
                                            }
                                            continue;
                                        }
                                        if (string.Equals(sourceSchemaField.StaticName, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aio(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            //DocIcon is System field. To bypass the "DocIcon" field error when creating a document type with the same name
                                            continue;
                                        }
                                        // The same duplicate guard as above, applied to every
                                        // other field that passed the category check.
                                        if (!_sourceListAssociatedFields.ContainsKey(sourceSchemaField))
                                        {
                                            _sourceListAssociatedFields.Add(sourceSchemaField, null);
                                        }

                                        // The field is recorded with a null value first and then
                                        // passed to GetAssociatableField as an ordinary column.
                                        associateField = GetAssociatableField(sourceSchemaField, ColumnType.Ordinary);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Logs only the exception message, under the per-field message
                                    // key, and the loop continues with the next source field.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aey(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aip(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aec(), ex.Message);
                                }
                            }
                            // Creation needs a non-null _fieldstoCreate, a non-null schema and
                            // _canProceedMigration still true. Worked case: if the schema is null
                            // while _canProceedMigration is true, neither this block nor the
                            // else-if below runs.
                            if (_fieldstoCreate != null && _fieldstoCreate.FieldCollectionSchema != null && _canProceedMigration)
                            {
                                // Set true by a site-column success or by a column creation with
                                // no error entries. It alone decides whether the resync and the
                                // later associations run.
                                bool addFieldList = false;

                                fieldCollectionSchemaRoot = _fieldstoCreate.FieldCollectionSchema;
                                // Site columns are handled before the schema columns are created,
                                // and each result is reported separately through
                                // TrackImportProcess.
                                if (_siteColumns.Count > 0)
                                {
                                    string[] failedFields = null;
                                    // Destinations with MajorVersion above 1 are checked through
                                    // IsTaxonomyFieldCatalogColumn on the linked site column
                                    // values. Older destinations have the site columns associated
                                    // through _x64Updater, which returns the failed entries.
                                    if ((int)_destinationList.XPlicaSPListManager.Version.MajorVersion > 1)
                                    {
                                        List<XPlicaFieldDetails> correctFields = new List<XPlicaFieldDetails>();
                                        foreach (XPlicaFieldDetails xplicaField in _siteColumnsList.Values)
                                        {
                                            correctFields.Add(xplicaField);
                                        }

                                        // A single name is returned. Null or empty means no
                                        // mismatch, so failedFields stays null and the path counts
                                        // as success.
                                        string mismatchField = _destinationList.IsTaxonomyFieldCatalogColumn(correctFields);
                                        if (!string.IsNullOrEmpty(mismatchField))
                                        {
                                            failedFields = new string[] { mismatchField };
                                        }
                                    }
                                    else
                                    {
                                        // The list id is passed as a string, together with the
                                        // list title, for the older destination path.
                                        failedFields = _x64Updater.AssociateSiteColumns(_siteColumns, _destinationList.XPlicaSPListManager.Id.ToString(), _destinationList.Title);
                                    }
                                    StringBuilder siteColumns = new StringBuilder();
                                    // Null and empty arrays both count as success. Each site
                                    // column is wrapped between the abr and aiq values on its own
                                    // line and reported with ActionResult 0.
                                    if (failedFields == null || (failedFields != null && failedFields.Length == 0))
                                    {
                                        foreach (string siteColumnInfo in _siteColumns)
                                        {
                                            siteColumns.AppendLine(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.abr() + siteColumnInfo + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiq());
                                        }
                                        string failedSiteColumns = siteColumns.ToString();
                                        // Because _siteColumns.Count is above 0, at least one line
                                        // has been appended, so the string is not empty and
                                        // Substring stays in range. Only the last character is
                                        // removed.
                                        failedSiteColumns = failedSiteColumns.Substring(0, failedSiteColumns.Length - 1);
                                        _taskRunnerCore.ActionResult = 0;
                                        _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.air() + failedSiteColumns;
                                        addFieldList = true;
                                        _taskRunnerCore.TrackImportProcess();
                                    }
                                    else if (failedFields != null && failedFields.Length > 0)
                                    {
                                        _taskRunnerCore.ActionResult = 0;
                                        _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ais();
                                        siteColumns = new StringBuilder();
                                        foreach (string failedField in failedFields)
                                        {
                                            siteColumns.AppendLine(failedField);
                                        }
                                        _taskRunnerCore.ActionRemarks = siteColumns.ToString();
                                        _taskRunnerCore.TrackImportProcess();

                                        //Considering the failure reason as field error
                                        _fieldErrorDescription = AppendActionString(_fieldErrorDescription, siteColumns.ToString());
                                        _canProceedMigration = false;
                                    }
                                }
                                // The column creation does not check _canProceedMigration. After a
                                // site-column failure it still runs, and if it returns no error
                                // entries addFieldList becomes true, so the resync and
                                // associations below still happen.
                                if (fieldCollectionSchemaRoot.Elements().Count() > 0)
                                {
                                    // Starts empty, so a path that creates nothing counts as
                                    // success.
                                    string[] createdColumns = new string[0];
                                    if ((int)_destinationList.XPlicaSPListManager.Version.MajorVersion > 1)
                                    {
                                        // Destinations with MajorVersion above 1 turn the schema
                                        // into field objects and create them through
                                        // CreateTaxonomyColumns on the destination fields, passing
                                        // its list manager and id.
                                        var xplicaFields = _fieldstoCreate.GenerateSOMSchema(fieldCollectionSchemaRoot).ToList();
                                       
                                        createdColumns = _destinationList.Fields.CreateTaxonomyColumns(xplicaFields, _destinationList.XPlicaSPListManager, _destinationList.Id); 
                                         
                                    }
                                    else
                                    {
                                        // Older destinations convert the schema into column
                                        // details. If the conversion yields none, CreateColumn is
                                        // not called and createdColumns stays empty.
                                        XPlicaListManagement12.ColumnDetails[] columndetails = ConvertXPlicaColumnDetails(_fieldstoCreate.GenerateSOMSchema(fieldCollectionSchemaRoot));
                                        if (columndetails.Count() > 0)
                                        {
                                            createdColumns = _x64Updater.CreateColumn(columndetails, _destinationList.Title);
                                        }
                                    }
                                    StringBuilder columns = new StringBuilder();
                                    // Returned strings are treated as error entries: a non-empty
                                    // array is appended to _fieldErrorDescription and stops
                                    // migration. A null or empty array sets addFieldList.
                                    if (createdColumns != null && createdColumns.Length != 0)
                                    {
                                        foreach (string columnInfo in createdColumns)
                                        {
                                            columns.AppendLine(columnInfo);
                                        }
                                        _fieldErrorDescription = AppendActionString(_fieldErrorDescription, columns.ToString());
                                        _canProceedMigration = false;
                                    }
                                    else
                                    {
                                        addFieldList = true;
                                    }
                                }
                                // Resyncs the destination before any rename or association, so the
                                // lookups by internal name below run against the synced field set.
                                if (addFieldList)
                                {
                                    _destinationList.SyncFields();
                                    bool fieldListUpdate = false;
                                    foreach (KeyValuePair<XPlicaFieldDetails, XPlicaFieldDetails> KeyPair in _siteColumnsList)
                                    {
                                        // When a linked site column's internal name differs from
                                        // the source field's, the destination field is found by
                                        // the value's InternalName. The source internal name is then
                                        // written into the given attribute so that the names line
                                        // up. The fields are re-synced only if at least one field
                                        // was updated.
                                        if (!string.Equals(KeyPair.Key.InternalName, KeyPair.Value.InternalName, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            // GetExistingField is called with the linked site
                                            // column's internal name. If it returns null, the next line
                                            // throws and the outer catch ends this whole option.
                                            XPlicaFieldDetails destinationField = _destinationList.Fields.GetExistingField(KeyPair.Value.InternalName);
                                            destinationField.Details.Attributes[Pelvera.XPlica.Exporting.XPlicaListManagement15.br.agq()].Value = KeyPair.Key.InternalName;
                                            destinationField.UpdateField();
                                            // Each alignment is logged with the source internal
                                            // name first and the linked site column's internal
                                            // name second.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aey(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aip(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ait() + KeyPair.Key.InternalName + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.agm() + KeyPair.Value.InternalName);
                                            fieldListUpdate = true;
                                        }
                                    }
                                    if (fieldListUpdate)
                                    {
                                        _destinationList.SyncFields();
                                    }
                                    // Unavailable fields are associated only on this success path.
                                    // Each is tracked with the aiu status and ActionResult 0, and
                                    // ActionRemarks is cleared so that remarks set earlier on the
                                    // shared runner do not carry into these entries.
                                    foreach (XPlicaFieldDetails unAvailableField in _unavailableFields.Keys)
                                    {
                                        associateField = GetAssociatableField(unAvailableField, ColumnType.Ordinary);
                                        _taskRunnerCore.ActionSource = _sourceList.XPlicaSPListIdentifier;
                                        _taskRunnerCore.ActionSourceItemName = unAvailableField.SingleValuedDisplayName;
                                        _taskRunnerCore.ActionDestination = _destinationList.XPlicaSPListIdentifier;
                                        _taskRunnerCore.ActionDestinationItemName = unAvailableField.InternalName;
                                        _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiu();
                                        _taskRunnerCore.ActionRemarks = "";
                                        _taskRunnerCore.ActionResult = 0;
                                        _taskRunnerCore.TrackImportProcess();
                                    }
                                    // Site column keys are associated last, after the resync and
                                    // any internal-name alignment.
                                    foreach (XPlicaFieldDetails siteColumn in _siteColumnsList.Keys)
                                    {
                                        associateField = GetAssociatableField(siteColumn, ColumnType.Ordinary);
                                    }
                                }
                            }
                            else if(!_canProceedMigration)
                            {
                                foreach (XPlicaFieldDetails unAvailableField in _unavailableFields.Keys)
                                {
                                    _taskRunnerCore.ActionSource = _sourceList.XPlicaSPListIdentifier;
                                    _taskRunnerCore.ActionSourceItemName = unAvailableField.SingleValuedDisplayName;
                                    _taskRunnerCore.ActionDestination = _destinationList.XPlicaSPListIdentifier;
                                    _taskRunnerCore.ActionDestinationItemName = unAvailableField.InternalName;
                                    _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.agv() + unAvailableField.SingleValuedDisplayName + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.abs();
                                    _taskRunnerCore.ActionRemarks = "";
                                    _taskRunnerCore.ActionResult = 0;
                                    _taskRunnerCore.TrackImportProcess();
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // Logs only the message under the option-level key. The break below is
                            // still reached, so the default-field step runs.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aey(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aip(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiv(), ex.Message);
                        }
                        break;
                    // This option has no option-level try. An exception in the post-loop block
                    // here skips AssociateSourceListDefaultFields and goes to the outer catch.
                    case ExportSharePointColumnsOptions.ExportSelected:

                        // Each configured column name is handled on its own. Failures are logged
                        // per column by the catch at the end of the loop body.
                        foreach (string sourceColumn in (_taskSettings.Metadata.Columns))
                        {
                            try
                            {
                                // Empty or whitespace-only names are skipped without any log
                                // entry.
                                if (sourceColumn.Trim() != string.Empty)
                                {
                                    XPlicaFieldDetails sourceSchemaField = null;
                                    XPlicaFieldDetails validateDefaultField = null;
                                    associateField = null;
                                    bool isFieldPresentInDestination = false;
                                    try
                                    {
                                        // Pre-check: if the named field's type matches the aiw
                                        // value, _idAssociationRequested is set and the column is
                                        // skipped entirely. This method never clears that flag.
                                        validateDefaultField = _sourceList.Fields.GetExistingField(sourceColumn);
                                        if (validateDefaultField != null && string.Equals(validateDefaultField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiw(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            _idAssociationRequested = true;
                                            continue;
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // A failed lookup is logged and processing goes on with
                                        // validateDefaultField still null.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aey(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aip(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aix(), ex.Message);
                                    }
                                    // Columns already present in _destinationListUpdateFields are
                                    // not scanned. The else branch logs the column name with the
                                    // ajd value instead.
                                    if (!_destinationListUpdateFields.ContainsKey(sourceColumn))
                                    {
                                        // Every source field is scanned for each selected column.
                                        // With 3 columns and 20 fields that is up to 60 progress
                                        // updates, fewer when a scan stops early.
                                        foreach (XPlicaFieldDetails field in _sourceList.Fields)
                                        {
                                            try
                                            {
                                                // Cleared per scanned field, so the break check
                                                // below only sees a result from the current field.
                                                associateField = null;
                                                _taskRunnerCore.ActionTime = DateTime.Now;
                                                _taskRunnerCore.ActionSource = _sourceList.XPlicaSPListIdentifier;
                                                _taskRunnerCore.ActionName = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aik() + field.SingleValuedDisplayName + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ail();
                                                _taskRunnerCore.ActionSourceItemName = field.SingleValuedDisplayName;
                                                 _taskRunnerCore.UpdateRunnerUI(_taskRunnerCore._actionName, _taskRunnerCore._index, TaskRunnerCore.UIUpdateState.Migration);
                                                _taskRunnerCore.ActionName = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aim();
                                                if (TaxHTFields.Contains(field))
                                                {
                                                    continue;
                                                }
                                                if (IsSpecialField(field))
                                                {
                                                    continue;
                                                }
                                                // A field matches when its internal name equals the
                                                // column name ignoring case, or does so after
                                                // replacing the aiy value with the aiz value. For
                                                // example, internal name "A" matches column "a".
                                                if (string.Compare(field.InternalName, sourceColumn, true, CultureInfo.InvariantCulture) == 0 || string.Compare(field.InternalName.Replace(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiy(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiz()), sourceColumn, true, CultureInfo.InvariantCulture) == 0)
                                                {
                                                    // Only matching fields in these categories are
                                                    // recorded. This list checks the display name
                                                    // through IsDefaultSourceField and leaves out the
                                                    // community, data connection and discussion checks.
                                                    // A matching field outside all of them leaves
                                                    // sourceSchemaField null and is reported as
                                                    // unavailable below.
                                                    if (field.IsCommunityReadOnlyField() || field.IsDefaultColumn() || IsDefaultSourceField(field.SingleValuedDisplayName) || IsFieldUsedInMapping(field) || IsCalculatedField(field))
                                                    {
                                                        if (field.SingleValuedDisplayName.Equals(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.acj(), StringComparison.InvariantCultureIgnoreCase) && field.StaticName.Equals(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.kh(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            continue;
                                                        }
                                                        if (field.FieldType.Equals(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aci(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            //ContentType field is not allowed as Unavailable field.
                                                            isFieldPresentInDestination = true;
                                                            // Content type columns end the scan here. The flag
                                                            // then makes the outer loop skip the column without
                                                            // reporting it as unavailable.
                                                            break;
                                                        }
                                                        // The matched field is recorded and associated, and
                                                        // becomes sourceSchemaField, so the column no longer
                                                        // counts as unavailable.
                                                        _sourceListAssociatedFields.Add(field, null);
                                                        sourceSchemaField = field;
                                                        associateField = GetAssociatableField(field, ColumnType.Ordinary);
                                                        //When exporting list containing "LinkTitle" column, If the source web does not contain the same column instead contains a column ends with "LinkTitle" eg: "Item LinkTitle" column, the column export goes infinite
                                                        if (string.Equals(field.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aja(), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            // For fields of the aja type, the field named by ajb
                                                            // is fetched, recorded and associated instead, and
                                                            // replaces sourceSchemaField.
                                                            XPlicaFieldDetails linkTitleField = _sourceList.Fields.GetExistingField(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ajb());
                                                            _sourceListAssociatedFields.Add(linkTitleField, null);
                                                            sourceSchemaField = linkTitleField;
                                                            associateField = GetAssociatableField(linkTitleField, ColumnType.Ordinary);
                                                        }
                                                        // The scan stops at the first associated field. If
                                                        // GetAssociatableField returned null, scanning goes
                                                        // on, and a later field matching the same name can
                                                        // be recorded too.
                                                        if (associateField != null)
                                                        {
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                // Logs only the message and moves on to the next
                                                // source field of the same column.
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aey(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aip(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aec(), ex.Message);
                                            }
                                        }
                                        // Skips the unavailable check for content type columns.
                                        if (isFieldPresentInDestination)
                                        {
                                            continue;
                                        }
                                        // No field was recorded: an entry built from ajc, the
                                        // column name and abs is appended to
                                        // _fieldErrorDescription, and the name is added to
                                        // _sourceListUnavailableFields.
                                        if (sourceSchemaField == null)
                                        {
                                            _fieldErrorDescription = AppendActionString(_fieldErrorDescription, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ajc() + sourceColumn + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.abs());
                                            _sourceListUnavailableFields.Add(sourceColumn);
                                            // Migration is stopped only when the destination's
                                            // WebReachableType differs from the default value of
                                            // SharePointType. With the default value the column is
                                            // still reported, but migration may go on.
                                            if (_destinationList.XPlicaSPListManager.RequestManager.WebReachableType != default(SharePointType))
                                            {
                                                _canProceedMigration = false;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aey(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aip(), sourceColumn, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ajd());
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Logs the message under the per-column key, and the next
                                // configured column is handled.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aey(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aip(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aje(), ex.Message);
                            }
                        }
                        // Same gate and steps as the first option, driven by _canProceedMigration,
                        // with two differences: a site-column failure sets ActionResult to 1, and
                        // there is no internal-name alignment step before the associations.
                        if (_fieldstoCreate != null && _fieldstoCreate.FieldCollectionSchema != null && _canProceedMigration)
                        {
                            bool addFieldList = false;

                            fieldCollectionSchemaRoot = _fieldstoCreate.FieldCollectionSchema;
                            if (_siteColumns.Count > 0)
                            {
                                 
                                string[] failedFields = null;
                                // The same version split as above: IsTaxonomyFieldCatalogColumn
                                // for MajorVersion above 1, _x64Updater.AssociateSiteColumns
                                // otherwise.
                                if ((int)_destinationList.XPlicaSPListManager.Version.MajorVersion > 1)
                                {
                                    List<XPlicaFieldDetails> correctFields = new List<XPlicaFieldDetails>();
                                    foreach (XPlicaFieldDetails xplicaField in _siteColumnsList.Values)
                                    {
                                        correctFields.Add(xplicaField);
                                    }

                                    string mismatchField = _destinationList.IsTaxonomyFieldCatalogColumn(correctFields);
                                    if (!string.IsNullOrEmpty(mismatchField))
                                    {
                                        failedFields = new string[] { mismatchField };
                                    }
                                }
                                else
                                {
                                    failedFields = _x64Updater.AssociateSiteColumns(_siteColumns, _destinationList.XPlicaSPListManager.Id.ToString(), _destinationList.Title);
                                }
                                StringBuilder siteColumns = new StringBuilder();
                                // addFieldList is set before the lines are built.
                                // _siteColumns.Count is above 0 here, so the Substring below stays
                                // in range.
                                if (failedFields == null || (failedFields != null && failedFields.Length == 0))
                                {
                                    addFieldList = true;
                                    foreach (string siteColumnInfo in _siteColumns)
                                    {
                                        siteColumns.AppendLine(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.abr() + siteColumnInfo + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiq());
                                    }
                                    _taskRunnerCore.ActionResult = 0;
                                    string failedSiteColumns = siteColumns.ToString();
                                    failedSiteColumns = failedSiteColumns.Substring(0, failedSiteColumns.Length - 1);
                                    _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.air() + failedSiteColumns;
                                    _taskRunnerCore.TrackImportProcess();
                                }
                                else if (failedFields != null && failedFields.Length > 0)
                                {
                                    // Unlike the other two options, a site-column failure here is
                                    // tracked with ActionResult 1, and _canProceedMigration is
                                    // cleared.
                                    _taskRunnerCore.ActionResult = 1;
                                    _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ais();
                                    siteColumns = new StringBuilder();
                                    foreach (string failedField in failedFields)
                                    {
                                        siteColumns.AppendLine(failedField);
                                    }
                                    _taskRunnerCore.ActionRemarks = siteColumns.ToString();
                                    _taskRunnerCore.TrackImportProcess();
                                    _fieldErrorDescription = AppendActionString(_fieldErrorDescription, siteColumns.ToString());
                                    _taskRunnerCore.TrackImportProcess();
                                    _canProceedMigration = false;
                                }
                            }
                            // Column creation still runs after a site-column failure, because only
                            // the element count is checked.
                            if (fieldCollectionSchemaRoot.Elements().Count() > 0)
                            {
                                string[] createdColumns = new string[0];
                                if ((int)_destinationList.XPlicaSPListManager.Version.MajorVersion > 1)
                                {
                                    var xplicaFields = _fieldstoCreate.GenerateSOMSchema(fieldCollectionSchemaRoot).ToList();

                                    createdColumns = _destinationList.Fields.CreateTaxonomyColumns(xplicaFields, _destinationList.XPlicaSPListManager, _destinationList.Id);

                                }
                                else
                                {
                                    XPlicaListManagement12.ColumnDetails[] columndetails = ConvertXPlicaColumnDetails(_fieldstoCreate.GenerateSOMSchema(fieldCollectionSchemaRoot));
                                    if (columndetails.Count() > 0)
                                    {
                                        createdColumns = _x64Updater.CreateColumn(columndetails, _destinationList.Title);
                                    }
                                }
                                StringBuilder columns = new StringBuilder();
                                // Returned strings are error entries. An empty or null result sets
                                // addFieldList.
                                if (createdColumns != null && createdColumns.Length != 0)
                                {
                                    foreach (string columnInfo in createdColumns)
                                    {
                                        columns.AppendLine(columnInfo);
                                    }
                                    _fieldErrorDescription = AppendActionString(_fieldErrorDescription, columns.ToString());
                                    _canProceedMigration = false;
                                }
                                else
                                {
                                    addFieldList = true;
                                }
                            }
                            // After the resync, unavailable fields and site columns are associated
                            // directly, without comparing internal names.
                            if (addFieldList)
                            {
                                _destinationList.SyncFields();
                                foreach (XPlicaFieldDetails unAvailableField in _unavailableFields.Keys)
                                {
                                    associateField = GetAssociatableField(unAvailableField, ColumnType.Ordinary);
                                    _taskRunnerCore.ActionSource = _sourceList.XPlicaSPListIdentifier;
                                    _taskRunnerCore.ActionSourceItemName = unAvailableField.SingleValuedDisplayName;
                                    _taskRunnerCore.ActionDestination = _destinationList.XPlicaSPListIdentifier;
                                    _taskRunnerCore.ActionDestinationItemName = unAvailableField.InternalName;
                                    _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiu();
                                    _taskRunnerCore.ActionRemarks = "";
                                    _taskRunnerCore.ActionResult = 0;
                                    _taskRunnerCore.TrackImportProcess();
                                }
                                foreach (XPlicaFieldDetails siteColumn in _siteColumnsList.Keys)
                                {
                                    associateField = GetAssociatableField(siteColumn, ColumnType.Ordinary);
                                }
                            }
                        }
                        else if(!_canProceedMigration)
                        {
                            foreach (XPlicaFieldDetails unAvailableField in _unavailableFields.Keys)
                            {
                                _taskRunnerCore.ActionSource = _sourceList.XPlicaSPListIdentifier;
                                _taskRunnerCore.ActionSourceItemName = unAvailableField.SingleValuedDisplayName;
                                _taskRunnerCore.ActionDestination = _destinationList.XPlicaSPListIdentifier;
                                _taskRunnerCore.ActionDestinationItemName = unAvailableField.InternalName;
                                _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.agv() + unAvailableField.SingleValuedDisplayName + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.abs();
                                _taskRunnerCore.ActionRemarks = "";
                                _taskRunnerCore.ActionResult = 0;
                                _taskRunnerCore.TrackImportProcess();
                            }
                        }
                        break;
                    // Takes every source field except the excluded ones, with the same per-field
                    // and option-level exception handling as the first option.
                    case ExportSharePointColumnsOptions.DoNotExportExcludedColumns:
                        try
                        {
                            foreach (XPlicaFieldDetails sourceSchemaField in _sourceList.Fields)
                            {
                                try
                                {
                                    // Exclusion compares the field's display name with the
                                    // configured list, before any progress is reported for that
                                    // field.
                                    if (_taskSettings.Metadata.Columns.Contains(sourceSchemaField.SingleValuedDisplayName))
                                    {
                                        continue;
                                    }
                                    associateField = null;
                                    _taskRunnerCore.ActionTime = DateTime.Now;
                                    _taskRunnerCore.ActionSource = _sourceList.XPlicaSPListIdentifier;
                                    _taskRunnerCore.ActionName = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aik() + sourceSchemaField.SingleValuedDisplayName + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ail();
                                    _taskRunnerCore.ActionSourceItemName = sourceSchemaField.SingleValuedDisplayName;
                                   _taskRunnerCore.UpdateRunnerUI(_taskRunnerCore._actionName, _taskRunnerCore._index, TaskRunnerCore.UIUpdateState.Migration); 
                                    _taskRunnerCore.ActionName = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aim();
                                    if (_destinationList != null)
                                    {
                                        _taskRunnerCore._actionDestination = _destinationList.XPlicaSPListIdentifier;
                                    }
                                    else
                                    {
                                        _taskRunnerCore._actionDestination = _targetWeb.XPlicaSPWebIdentifier;
                                    }
                                    if (TaxHTFields.Contains(sourceSchemaField))
                                    {
                                        continue;
                                    }
                                    if (IsSpecialField(sourceSchemaField))
                                    {
                                        continue;
                                    }
                                    // A shorter category list than the first option: no community,
                                    // data connection or discussion board checks.
                                    if (_destinationList != null && 
                                        (sourceSchemaField.IsCommunityReadOnlyField() ||
                                        sourceSchemaField.IsDefaultColumn() ||
                                        IsFieldUsedInMapping(sourceSchemaField) ||
                                        IsCalculatedField(sourceSchemaField)))
                                    {
                                        if (string.Equals(sourceSchemaField.FieldType, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.afr(), StringComparison.InvariantCultureIgnoreCase) && _destinationList.TemplateType == (int)XPlicaListTemplateType.IssueTracking)
                                        {
                                            //No internal name match required when the discussion list creating in a issue tracking library should not be created as unavailable field.
                                            continue;
                                        }
                                        // Skips the static-name match on ain and lookup
                                        // secondaries, as in the first option.
                                        if (string.Equals(sourceSchemaField.StaticName, Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ain(), StringComparison.InvariantCultureIgnoreCase) || IsLookupSecondary(sourceSchemaField))
                                        {
                                            continue;
                                        }
                                    
                                        if (sourceSchemaField.SingleValuedDisplayName.Equals(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.acj(), StringComparison.InvariantCultureIgnoreCase) && sourceSchemaField.StaticName.Equals(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.kh(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            continue;
                                        }
                                        // Content type fields are always skipped here. The
                                        // template 880 exception of the first option does not
                                        // apply.
                                        if (sourceSchemaField.FieldType.Equals(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aci(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            //ContentType field is not allowed as Unavailable field.
                                            continue;
                                        }
                                        // Added without the ContainsKey check used in the first
                                        // option.
                                        _sourceListAssociatedFields.Add(sourceSchemaField, null);
                                        associateField = GetAssociatableField(sourceSchemaField, ColumnType.Ordinary);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aey(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aip(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aec(), ex.Message);
                                }
                            }
                            // This option is gated on _canProceedFileMigration instead of
                            // _canProceedMigration, and its failures clear that flag.
                            if (_fieldstoCreate != null && _fieldstoCreate.FieldCollectionSchema != null && _canProceedFileMigration)
                            {
                                bool addFieldList = false;
                                fieldCollectionSchemaRoot = _fieldstoCreate.FieldCollectionSchema;
                                if (_siteColumns.Count > 0)
                                {
                                    string[] failedFields = null;
                                    if ((int)_destinationList.XPlicaSPListManager.Version.MajorVersion > 1)
                                    {
                                        List<XPlicaFieldDetails> correctFields = new List<XPlicaFieldDetails>();
                                        foreach (XPlicaFieldDetails xplicaField in _siteColumnsList.Values)
                                        {
                                            correctFields.Add(xplicaField);
                                        }

                                        string mismatchField = _destinationList.IsTaxonomyFieldCatalogColumn(correctFields);
                                        if (!string.IsNullOrEmpty(mismatchField))
                                        {
                                            failedFields = new string[] { mismatchField };
                                        }
                                    }
                                    else
                                    {
                                        failedFields = _x64Updater.AssociateSiteColumns(_siteColumns, _destinationList.XPlicaSPListManager.Id.ToString(), _destinationList.Title);
                                    }
                                    StringBuilder siteColumns = new StringBuilder();
                                    if (failedFields == null || (failedFields != null && failedFields.Length == 0))
                                    {
                                        foreach (string siteColumnInfo in _siteColumns)
                                        {
                                            siteColumns.AppendLine(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.abr() + siteColumnInfo + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiq());
                                        }
                                        _taskRunnerCore.ActionResult = 0;
                                        string failedSiteColumns = siteColumns.ToString();
                                        failedSiteColumns = failedSiteColumns.Substring(0, failedSiteColumns.Length - 1);
                                        _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.air() + failedSiteColumns;
                                        addFieldList = true;
                                        _taskRunnerCore.TrackImportProcess();
                                    }
                                    else if (failedFields != null && failedFields.Length > 0)
                                    {
                                        _taskRunnerCore.ActionResult = 0;
                                        _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ais();
                                        siteColumns = new StringBuilder();
                                        foreach (string failedField in failedFields)
                                        {
                                            siteColumns.AppendLine(failedField);
                                        }
                                        _taskRunnerCore.ActionRemarks = siteColumns.ToString();
                                        _taskRunnerCore.TrackImportProcess();
                                        _fieldErrorDescription = AppendActionString(_fieldErrorDescription, siteColumns.ToString());
                                        // Only _canProceedFileMigration is cleared.
                                        // _canProceedMigration is left as it was.
                                        _canProceedFileMigration = false;
                                    }
                                }
                                if (fieldCollectionSchemaRoot.Elements().Count() > 0)
                                {
                                    string[] createdColumns = new string[0];
                                    if ((int)_destinationList.XPlicaSPListManager.Version.MajorVersion > 1)
                                    {
                                        var xplicaFields = _fieldstoCreate.GenerateSOMSchema(fieldCollectionSchemaRoot).ToList();

                                        createdColumns = _destinationList.Fields.CreateTaxonomyColumns(xplicaFields, _destinationList.XPlicaSPListManager, _destinationList.Id);

                                    }
                                    else
                                    {
                                        XPlicaListManagement12.ColumnDetails[] columndetails = ConvertXPlicaColumnDetails(_fieldstoCreate.GenerateSOMSchema(fieldCollectionSchemaRoot));
                                        if (columndetails.Count() > 0)
                                        {
                                            createdColumns = _x64Updater.CreateColumn(columndetails, _destinationList.Title);
                                        }
                                    }
                                    StringBuilder failedColumns = new StringBuilder();
                                    if (createdColumns != null && createdColumns.Length != 0)
                                    {
                                        foreach (string columnInfo in createdColumns)
                                        {
                                            failedColumns.AppendLine(columnInfo);
                                        }
                                        _fieldErrorDescription = AppendActionString(_fieldErrorDescription, failedColumns.ToString());
                                        // Column creation errors also clear only
                                        // _canProceedFileMigration.
                                        _canProceedFileMigration = false;
                                    }
                                    else
                                    {
                                        addFieldList = true;
                                    }
                                }
                                // Same resync, internal-name alignment and association steps as
                                // the first option.
                                if (addFieldList)
                                {
                                    _destinationList.SyncFields();
                                    bool fieldListUpdate = false;
                                    foreach (KeyValuePair<XPlicaFieldDetails, XPlicaFieldDetails> KeyPair in _siteColumnsList)
                                    {
                                        if (!string.Equals(KeyPair.Key.InternalName, KeyPair.Value.InternalName, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            XPlicaFieldDetails destinationField = _destinationList.Fields.GetExistingField(KeyPair.Value.InternalName);
                                            destinationField.Details.Attributes[Pelvera.XPlica.Exporting.XPlicaListManagement15.br.agq()].Value = KeyPair.Key.InternalName;
                                            destinationField.UpdateField();
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aey(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aip(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.ait() + KeyPair.Key.InternalName + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.agm() + KeyPair.Value.InternalName);
                                            fieldListUpdate = true;
                                        }
                                    }
                                    if (fieldListUpdate)
                                    {
                                        _destinationList.SyncFields();
                                    }
                                    foreach (XPlicaFieldDetails unAvailableField in _unavailableFields.Keys)
                                    {
                                        associateField = GetAssociatableField(unAvailableField, ColumnType.Ordinary);
                                        _taskRunnerCore.ActionSource = _sourceList.XPlicaSPListIdentifier;
                                        _taskRunnerCore.ActionSourceItemName = unAvailableField.SingleValuedDisplayName;
                                        _taskRunnerCore.ActionDestination = _destinationList.XPlicaSPListIdentifier;
                                        _taskRunnerCore.ActionDestinationItemName = unAvailableField.InternalName;
                                        _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiu();
                                        _taskRunnerCore.ActionRemarks = "";
                                        _taskRunnerCore.ActionResult = 0;
                                        _taskRunnerCore.TrackImportProcess();
                                    }
                                    foreach (XPlicaFieldDetails siteColumn in _siteColumnsList.Keys)
                                    {
                                        associateField = GetAssociatableField(siteColumn, ColumnType.Ordinary);
                                    }
                                }
                            }
                            else if (!_canProceedFileMigration)
                            {
                                foreach (XPlicaFieldDetails unAvailableField in _unavailableFields.Keys)
                                {
                                    _taskRunnerCore.ActionSource = _sourceList.XPlicaSPListIdentifier;
                                    _taskRunnerCore.ActionSourceItemName = unAvailableField.SingleValuedDisplayName;
                                    _taskRunnerCore.ActionDestination = _destinationList.XPlicaSPListIdentifier;
                                    _taskRunnerCore.ActionDestinationItemName = unAvailableField.InternalName;
                                    _taskRunnerCore.Actionstatus = Pelvera.XPlica.Exporting.XPlicaListManagement15.br.agv() + unAvailableField.SingleValuedDisplayName + Pelvera.XPlica.Exporting.XPlicaListManagement15.br.abs();
                                    _taskRunnerCore.ActionRemarks = "";
                                    _taskRunnerCore.ActionResult = 0;
                                    _taskRunnerCore.TrackImportProcess();
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // Logs under the option-level key, and the break below is still
                            // reached.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aey(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aip(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aiv(), ex.Message);
                        }
                        break;
                }
                // Runs after whichever option ran, unless an exception escapes the switch, as it
                // can from the ExportSelected post-loop block.
                AssociateSourceListDefaultFields();
            }
            catch (Exception ex)
            {
                // Logs only the message, without the message key the other catches pass, and the
                // method then returns normally.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aey(), Pelvera.XPlica.Exporting.XPlicaListManagement15.br.aip(), ex.Message);
            }
        }
    }
}
