/*
 * Runs the export of one source folder tree into a destination folder, and supplies helpers that
 * the export uses for item metadata, version filtering and audience values.
 * ExportDocumentsAndLibraryMetadata prepares the list and root folder and obtains the destination
 * folder. It then hands the root's documents or contents, followed by its subfolders, to processor
 * objects dispatched through requestProcessor. Progress and error state is shared through instance
 * properties such as SourceURLPath, CurrentStep and EscapeReason, and through migration-rule flags
 * set before each dispatch. PopulateMetadata fills SourceLibraryMetadataColumns from per-item and
 * per-version hashtables and normalizes date values. The audience methods turn stored audience
 * text into IDs, directory paths and account names; RetrieveAudiences must run first for global
 * audiences to resolve.
 */
using System;
using System.IO;
using System.Web;
using System.Text;
using System.Collections;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Globalization;
using System.Web.Services;
using System.Web.Services.Protocols;

using Pelvera.Office.Application;
using Pelvera.Office.SharePoint.Remoting;
using Pelvera.Office.SharePoint.Remoting.RequestManagement;

using Pelvera.XPlica.Services12;
using Pelvera.XPlica;

using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

using SPGlobalAudience = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPGlobalAudience;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase      
    {
        /// <summary>
        /// Walks every metadata column known to ApplicationContext and stores a value for each in
        /// SourceLibraryMetadataColumns under its internal name. Version-dependent columns read
        /// columnHashTable by a key built from PropertyName; the others read metadataHashtable by
        /// internal name. Per-column failures are collected and logged without stopping the loop,
        /// then added to Errors as XML at the end.
        /// </summary>
        private void PopulateMetadata(SourceListItem smItem, Hashtable metadataHashtable, Hashtable columnHashTable)
        {
            object metadataValue = null;
            string columnName = string.Empty;
            LibraryMetadataColumn metadataColumn;
            // Collects one formatted message per failing column so they can all be reported
            // together in the finally block.
            StringBuilder strError = new StringBuilder();
            CultureInfo locale = CultureInfo.InvariantCulture;
            try
            {
                // Dates are parsed and re-rendered in the source library's culture. If building
                // that culture throws, the outer catch logs it and no column is populated for this
                // call.
                locale = new CultureInfo(this.SourceListItem.SourceLibraryLanguage, false);
                foreach (SourceListField SourceListFieldName in this.ApplicationContext.SourceLibraryMetadataColumns.Keys)
                {
                    metadataColumn = this.ApplicationContext.SourceLibraryMetadataColumns[SourceListFieldName];
                    columnName = metadataColumn.InternalName;
                    // Reset per column so a value from the previous column never leaks into one
                    // whose lookup is skipped or fails.
                    metadataValue = null;
                    // Columns whose value depends on the version being exported take it from
                    // columnHashTable; the else branch at the bottom handles all other columns.
                    if (metadataColumn.DoesVersionAffect == true)
                    {
                        if (columnHashTable != null && columnHashTable.ContainsKey(Utilities.HashTableKey(metadataColumn.PropertyName)))
                        {
                            metadataValue = columnHashTable[Utilities.HashTableKey(metadataColumn.PropertyName)];
                            // The raw value is stored first, so if date conversion below fails or
                            // no pattern matches, the column keeps the unconverted value.
                            metadataColumn.ColumnValue = metadataValue;
                            try
                            {
                                if (metadataValue != null)
                                {
                                    // Only date and date-time columns are converted; values of
                                    // other types stay as set above.
                                    if (metadataColumn.ColumnType == FieldType.DateTime || metadataColumn.ColumnType == FieldType.Date)
                                    {
                                        // Custom date columns are tried against the first two
                                        // exact formats, then the third, then a general parse; a
                                        // value matching none of them is left as is.
                                        if (metadataColumn.IsCustomColumn == true)
                                        {
                                            DateTime parsedDateTime = DateTime.Now;
                                            // A match on either exact format is read as local time
                                            // and converted to UTC. It is written in the culture's
                                            // general format, read back, then shifted by
                                            // SourceListTimeZone minutes. For example, a UTC
                                            // result of 15:00 with SourceListTimeZone -300 becomes
                                            // 10:00.
                                            if (DateTime.TryParseExact(metadataColumn.ColumnValue.ToString(), ApplicationConstants.DATEFORMAT1, locale, DateTimeStyles.AssumeLocal, out parsedDateTime) ||
                                                DateTime.TryParseExact(metadataColumn.ColumnValue.ToString(), ApplicationConstants.DATEFORMAT2, locale, DateTimeStyles.AssumeLocal, out parsedDateTime))
                                            {
                                                string tempDateTimeString = parsedDateTime.ToUniversalTime().ToString(locale.DateTimeFormat);
                                                if (DateTime.TryParse(tempDateTimeString, locale, DateTimeStyles.AssumeLocal, out parsedDateTime))
                                                {
                                                    metadataColumn.ColumnValue = parsedDateTime.AddMinutes(this.SourceListItem.SourceListTimeZone).ToString(locale.DateTimeFormat);
                                                }
                                                else
                                                {
                                                    // If the round trip through text fails, the UTC text
                                                    // is kept without the time zone shift.
                                                    metadataColumn.ColumnValue = tempDateTimeString;
                                                }
                                            }
                                            else if (DateTime.TryParseExact(metadataColumn.ColumnValue.ToString(), ApplicationConstants.DATEFORMAT3, locale, DateTimeStyles.AssumeLocal, out parsedDateTime))
                                            {
                                                // DATEFORMAT3 matches skip the UTC conversion and
                                                // only get the time zone shift.
                                                metadataColumn.ColumnValue = parsedDateTime.AddMinutes(this.SourceListItem.SourceListTimeZone).ToString(locale.DateTimeFormat);
                                            }
                                            else if (DateTime.TryParse(metadataColumn.ColumnValue.ToString(), locale, DateTimeStyles.None, out parsedDateTime))
                                            {
                                                // Last resort for custom columns: any value the
                                                // culture can parse is only reformatted, with no
                                                // zone adjustment.
                                                metadataColumn.ColumnValue = parsedDateTime.ToString(locale.DateTimeFormat);
                                            }
                                        }
                                        else
                                        {
                                            DateTime parsedDateTime = DateTime.Now;
                                            // Built-in date columns are only reformatted in the
                                            // library culture; text that cannot be parsed is kept
                                            // unchanged.
                                            if (DateTime.TryParse(metadataColumn.ColumnValue.ToString(), locale, DateTimeStyles.None, out parsedDateTime))
                                            {
                                                metadataColumn.ColumnValue = parsedDateTime.ToString(locale.DateTimeFormat);
                                            }
                                        }
                                    }
                                }
                            }
                            catch(Exception exception)
                            {
                                // The error is recorded for the report and also logged with the
                                // column's internal name and custom flag.
                                strError.AppendFormat(Resource.ERROR_METADATA_SYSTEM, SourceListFieldName.StaticName, exception.Message);
                                XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_METADATA_SYSTEM_FIELD
                              , SourceListFieldName.StaticName, columnName, metadataColumn.IsCustomColumn, exception.Message);
                            }
                            finally
                            {
                                // Runs even after a conversion error, so the column is always
                                // written back with at least its raw value.
                                this.SourceLibraryMetadataColumns[columnName] = metadataColumn;
                            }
                        }
                        else
                        {
                            // Custom columns of a list whose BaseType is 1 get no value from
                            // metadataHashtable; the else branch stores null for them.
                            if (!metadataColumn.IsCustomColumn || this.SourceListItem.BaseType != 1)
                            {
                                try
                                {
                                    if (metadataHashtable != null)
                                    {
                                        // A Hashtable indexer returns null for a missing key, so
                                        // an absent column yields a null value rather than an
                                        // error.
                                        metadataValue = metadataHashtable[columnName];
                                        // For lists with BaseTemplateID 108, a field whose Type
                                        // equals PUBLICHINT takes the MODIFIEDBY entry instead of
                                        // its own.
                                        if (this.SourceListItem.BaseTemplateID == 108 && SourceListFieldName.Type == ApplicationConstants.PUBLICHINT)
                                        {
                                            metadataValue = metadataHashtable[ApplicationConstants.MODIFIEDBY];
                                        }
                                    }
                                }
                                catch (Exception exception)
                                {
                                    strError.AppendFormat(Resource.ERROR_METADATA_SYSTEM, SourceListFieldName.StaticName, exception.Message);
                                    XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_METADATA_SYSTEM_FIELD
                                  , SourceListFieldName.StaticName, columnName, metadataColumn.IsCustomColumn, exception.Message);
                                }
                                finally
                                {
                                    // Stored in finally so the column is written even when the
                                    // lookup threw, keeping null in that case.
                                    metadataColumn.ColumnValue = metadataValue;
                                    this.SourceLibraryMetadataColumns[columnName] = metadataColumn;
                                }
                            }
                            else
                            {
                                // metadataValue is still null here, so the column is stored with
                                // no value.
                                metadataColumn.ColumnValue = metadataValue;
                                this.SourceLibraryMetadataColumns[columnName] = metadataColumn;
                            }
                        }
                    }
                    else
                    {
                        // Columns not affected by version always read metadataHashtable by
                        // internal name.
                        try
                        {
                            if (metadataHashtable != null)
                            {
                                metadataValue = metadataHashtable[columnName];
                            }
                        }
                        catch (Exception exception)
                        {
                            strError.AppendFormat(Resource.ERROR_METADATA_SYSTEM, SourceListFieldName.StaticName, exception.Message);
                            XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_METADATA_SYSTEM_FIELD
                          , SourceListFieldName.StaticName, columnName, metadataColumn.IsCustomColumn, exception.Message);
                        }
                        finally
                        {
                            metadataColumn.ColumnValue = metadataValue;
                            this.SourceLibraryMetadataColumns[columnName] = metadataColumn;
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Catches failures outside the per-column handlers, such as the culture lookup;
                // these end processing of all remaining columns.
                XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_METADATA_SYSTEM_FIELD, exception.Message);                
            }
            finally
            {
                if (strError.Length > 0)
                {
                    // Drops the final two characters of the collected messages before they are
                    // merged into the existing Errors XML by ConstructErrorXML.
                    strError.Remove(strError.Length - 2, 2);
                    this.Errors = ConstructErrorXML(strError.ToString(), this.Errors);
                }
            }
        }

        /// <summary>
        /// Exports one source root folder: prepares the list and folder, resolves or creates the
        /// destination folder, exports its documents or contents, then its subfolders. Returns
        /// false in three cases: the destination folder could not be obtained for a BaseType 1
        /// list, DoNotImportAnyContent is set, or ImportTopLevelOnly is set and top-level content
        /// is done. Every other path returns true, including caught exceptions and failed
        /// preparation.
        /// </summary>
        private bool ExportDocumentsAndLibraryMetadata(SourceFolder sourceRootFolder, string destinationUrl, SourceFolder destinationParentFolder, bool overwriteFolder, bool createFolderIfNotExists, double treeProportion)
        {
            bool exportTopLevelFolderDataStatus = true;
            SourceFolder destinationFolder = null;
            // These tracking properties feed progress reporting; the destination paths stay blank
            // until the dispatch methods fill them.
            this.SourceURLPath = sourceRootFolder.Url;
            this.SourceFolders = sourceRootFolder.ParentFolder.Url;
            this.SourceItemName = sourceRootFolder.Name;
            this.DestinationURLPath = "";
            this.DestinationItemURLPath = "";
            this.EscapeReason = string.Empty;
            try
            {
                // Both preparations must succeed; on failure, the else-if branches below report
                // lastErrorMessage or a missing destination folder.
                if (PrepareListExport(sourceRootFolder.ParentList) && PrepareFolderExport(sourceRootFolder, sourceRootFolder.Url, createFolderIfNotExists, 1d))
                {
                    // Progress is reset to 0 of 1 before work starts; the finally block sets it to
                    // 1 of 1.
                    this.ProcessIndex = 0d;
                    this.ProcessIndexMax = 1d;
                    this.InvokeCounters();
                    this.foldersProcessed++;
                    // The root folder's properties and permissions are loaded before its
                    // destination counterpart is created or looked up.
                    sourceRootFolder.LoadProperties();
                    sourceRootFolder.LoadPermissions();
                    // For lists whose BaseType is not 1, a root folder with a FolderItem is
                    // created at the destination; one without is only looked up. Neither call
                    // changes exportTopLevelFolderDataStatus, which stays true.
                    if (this.SourceListItem.BaseType != 1)
                    {
                        if (sourceRootFolder.FolderItem != null)
                        {
                            this.CreateDestinationFolder(sourceRootFolder, sourceRootFolder.FolderItem, destinationParentFolder, overwriteFolder, 1d, out destinationFolder);
                        }
                        else
                        {
                            this.GetDestinationFolder(sourceRootFolder, destinationParentFolder, overwriteFolder, out destinationFolder);
                        }
                    }
                    else
                    {
                        // For BaseType 1 lists, failing to get the destination folder stops the
                        // export of this tree.
                        exportTopLevelFolderDataStatus = this.GetDestinationFolder(sourceRootFolder, destinationParentFolder, overwriteFolder, out destinationFolder);
                    }
                    if (!exportTopLevelFolderDataStatus || this.ExportSettings.FolderOptions.DoNotImportAnyContent)
                    {
                        return false;
                    }
                    // BaseType 1 lists go through the document processor; all others go through
                    // the folder content processor.
                    if (this.SourceListItem.BaseType == 1)
                    {
                        this.ExportDocuments(sourceRootFolder, destinationUrl, destinationFolder, treeProportion);
                    }
                    else
                    {
                        this.ExportFolderContents(sourceRootFolder, destinationUrl, destinationFolder, treeProportion);
                    }
                    // With ImportTopLevelOnly, subfolders are skipped once the root's own content
                    // is done.
                    if (this.ExportSettings.FolderOptions.ImportTopLevelOnly)
                    {
                        return false;
                    }
                    // Subfolders are handled after the root content, using the same destination
                    // folder as their parent.
                    this.ExportFolders(sourceRootFolder, destinationUrl, destinationFolder, treeProportion);
                    if (sourceRootFolder.ParentList.BaseTemplateID == 108)
                    {
                        // For lists with BaseTemplateID 108, the folder's properties are copied
                        // first. Queued requests are then flushed so they are sent before the
                        // destination folder item is updated.
                        this.CopyDiscussionFolderProperties(destinationFolder, sourceRootFolder);
                        this.FlushRequests();
                        this.UpdateDiscussionItem(destinationFolder.FolderItem, true);
                    }
                }
                else if (!string.IsNullOrEmpty(this.lastErrorMessage))
                {
                    // Error code -4 marks a failed list or folder preparation, with
                    // lastErrorMessage as its description.
                    this.ReportErrorCode = -4;
                    this.CurrentStep = Resource.ERROR_PREPARE_LIBRARY_FOLDER_EXPORT;
                    this.ErrorDescription = this.lastErrorMessage;
                    this.InvokeStep();
                }
                else if (string.IsNullOrEmpty(this.CurrentStep) && !createFolderIfNotExists)
                {
                    // Reported only when preparation failed without a message, no step is set yet,
                    // and creating a missing folder was not allowed.
                    this.CurrentStep = Resource.ERROR_DESTINATION_FOLDER_MISSING;
                    this.InvokeStep();
                }
            }
            catch (Exception exception)
            {
                // Exceptions are logged with the web, source and destination URLs and do not
                // change the true return value.
                XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_EXPORT_STARTUP, exception.Message
                    , this.SourceListItem.ParentWeb.Url, sourceRootFolder.Url, destinationParentFolder.Url);
            }
            finally
            {
                // Runs on every exit, including the early false returns, so the counters always
                // end at 1 of 1.
                this.ProcessIndex = 0d;
                this.ProcessIndexMax = 1d;
                this.ProcessIndex = 1d;
                this.InvokeCounters();
            }
            return true;
        }

        /// <summary>
        /// Dispatches a TopLevelItemProcesor for the root folder as a PageStep request. It is
        /// skipped when only the folder structure is exported or CanProceed is false. Item
        /// migration rules are evaluated first when all three rule settings allow it, and the
        /// resulting ignoreMigration flag holds only for the dispatch.
        /// </summary>
        internal void ExportDocuments(SourceFolder sourceRootFolder, string destinationUrl, SourceFolder destinationFolder, double treeProportion)
        {
            // Process documents if specified in options
            if (this.ExportSettings.FolderOptions.ImportFolderStructureOnly == false && this.CanProceed == true)
            {
                TopLevelItemProcesor documentItemProcessor = null;
                // Progress text and paths are set before dispatch so the counters show which
                // folder pair is being worked on.
                this.CurrentProgress = Resource.STATUS_EXPORTING_DOCUMENTS_WITHIN;
                this.SourceURLPath = sourceRootFolder.Url;
                this.SourceFolders = sourceRootFolder.ParentList.Url;
                this.DestinationURLPath = destinationFolder.Url;
                this.DestinationFolders = destinationFolder.ParentList.Url;
                this.InvokeCounters();

                if (this.ExportSettings.ItemRuleSettings.ApplyMigrationCondition && this.ExportSettings.ItemMetadataRules.Count > 0 
                    && this.ExportSettings.ItemRuleSettings.MigrateIfRuleSatisfied)
                {
                    // A non-empty EscapeReason after FilterRuleApplied sets ignoreMigration for
                    // the dispatch below.
                    List<MigrationRules> itemRules = this.ExtractSelectionProperties(this.ExportSettings.ItemMetadataRules);
                    this.FilterRuleApplied(itemRules, this.SourceListItem.SourceInMilliSeconds);
                    ignoreMigration = !string.IsNullOrEmpty(this.EscapeReason);
                }
                try
                {
                    documentItemProcessor = new TopLevelItemProcesor(this, sourceRootFolder, destinationUrl, destinationFolder, treeProportion);
                    this.requestProcessor.DispatchManagedRequest(RequestType.PageStep, documentItemProcessor, false);
                }
                catch (SoapException exception)
                {
                    // SOAP faults are logged with the detail element's text when the fault carries
                    // one, otherwise with the message; no error reaches the caller.
                    XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_PROCESS_DOCUMENTS, exception.Detail != null ? exception.Detail.InnerText : exception.Message
                    , this.SourceListItem.ParentWeb.Url, sourceRootFolder.Url, destinationFolder.Url);
                }
                catch (Exception exception)
                {
                    XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_PROCESS_DOCUMENTS, exception.Message
                    , this.SourceListItem.ParentWeb.Url, sourceRootFolder.Url, destinationFolder.Url);
                }
                finally
                {
                    // EscapeReason and ignoreMigration are cleared so rule results from this
                    // folder do not carry over to the next dispatch.
                    documentItemProcessor = null;
                    EscapeReason = string.Empty;
                    ignoreMigration = false;
                }
            }
        } 

        /// <summary>
        /// Dispatches a TopLevelFolderProcessor as a FolderStep request to export the root folder's
        /// subfolders whenever CanProceed is true. Unlike the content methods, it is not skipped by
        /// ImportFolderStructureOnly. Folder migration rules, not item rules, decide
        /// ignoreFolderMigration. stepCount is passed to the processor in the position where the
        /// content methods pass treeProportion.
        /// </summary>
        internal void ExportFolders(SourceFolder sourceRootFolder, string destinationUrl, SourceFolder destinationFolder, double stepCount)
        {
            if (this.CanProceed == true)
            {
                TopLevelFolderProcessor documentFolderProcessor = null;
                this.CurrentProgress = Resource.STATUS_EXPORTING_FOLDERS_WITHIN;
                this.SourceURLPath = sourceRootFolder.Url;
                this.SourceFolders = sourceRootFolder.ParentList.Url;
                this.DestinationURLPath = destinationFolder.Url;
                this.DestinationFolders = destinationFolder.ParentList.Url;
                this.InvokeCounters();

                if (this.ExportSettings.FolderRuleSettings.ApplyMigrationCondition && this.ExportSettings.FolderMetadataRules.Count > 0
                    && this.ExportSettings.FolderRuleSettings.MigrateIfRuleSatisfied)
                {
                    List<MigrationRules> folderRules = this.ExtractSelectionProperties(this.ExportSettings.FolderMetadataRules);
                    this.FilterRuleApplied(folderRules, this.SourceListItem.SourceInMilliSeconds);
                    ignoreFolderMigration = !string.IsNullOrEmpty(this.EscapeReason);
                }
                try
                {
                    documentFolderProcessor = new TopLevelFolderProcessor(this, sourceRootFolder, destinationUrl, destinationFolder, stepCount);
                    this.requestProcessor.DispatchManagedRequest(RequestType.FolderStep, documentFolderProcessor, false);
                }
                catch (SoapException exception)
                {
                    // Logged under ERROR_ENUMERATING_ITEMS; as in the other dispatch methods, the
                    // failure is not rethrown.
                    XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_ENUMERATING_ITEMS, exception.Detail != null ? exception.Detail.InnerText : exception.Message
                    , this.SourceListItem.ParentWeb.Url, sourceRootFolder.Url, destinationFolder.Url);
                }
                catch (Exception exception)
                {
                    XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_ENUMERATING_ITEMS, exception.Message
                    , this.SourceListItem.ParentWeb.Url, sourceRootFolder.Url, destinationFolder.Url);
                }
                finally
                {
                    documentFolderProcessor = null;
                    // EscapeReason is reset so rule evaluation for the next folder starts empty.
                    EscapeReason = string.Empty;
                }
            }           
        }

        /// <summary>
        /// Exports the contents of a root folder in lists whose BaseType is not 1 by dispatching a
        /// TopLevelFolderContentProcessor as a PageStep request. Gating, rule handling and cleanup
        /// follow ExportDocuments, including its use of the item rules.
        /// </summary>
        internal void ExportFolderContents(SourceFolder sourceRootFolder, string destinationUrl, SourceFolder destinationFolder, double treeProportion)
        {
            // Process the documents if the export options do not restrict to folder structure only
            if (this.ExportSettings.FolderOptions.ImportFolderStructureOnly == false && this.CanProceed == true)
            {
                TopLevelFolderContentProcessor sourceFolderProcesor = null;
                this.CurrentProgress = Resource.STATUS_EXPORTING_CONTENTS_WITHIN;
                this.SourceURLPath = sourceRootFolder.Url;
                this.SourceFolders = sourceRootFolder.ParentList.Url;
                this.DestinationURLPath = destinationFolder.Url;
                this.DestinationFolders = destinationFolder.ParentList.Url;
                this.InvokeCounters();

                if (this.ExportSettings.ItemRuleSettings.ApplyMigrationCondition && this.ExportSettings.ItemMetadataRules.Count > 0
                    && this.ExportSettings.ItemRuleSettings.MigrateIfRuleSatisfied)
                {
                    // Item metadata rules decide ignoreMigration for the contents dispatch.
                    List<MigrationRules> folderRules = this.ExtractSelectionProperties(this.ExportSettings.ItemMetadataRules);
                    this.FilterRuleApplied(folderRules, this.SourceListItem.SourceInMilliSeconds);
                    ignoreMigration = !string.IsNullOrEmpty(this.EscapeReason);
                }
                try
                {
                    sourceFolderProcesor = new TopLevelFolderContentProcessor(this, sourceRootFolder, destinationUrl, destinationFolder, treeProportion);
                    this.requestProcessor.DispatchManagedRequest(RequestType.PageStep, sourceFolderProcesor, false);
                }
                catch (SoapException exception)
                {
                    // Failures are logged under ERROR_ENUMERATING_CONTENTS with the source and
                    // destination folder URLs.
                    XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_ENUMERATING_CONTENTS, exception.Detail != null ? exception.Detail.InnerText : exception.Message
                    , this.SourceListItem.ParentWeb.Url, sourceRootFolder.Url, destinationFolder.Url);
                }
                catch (Exception exception)
                {
                    XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_ENUMERATING_CONTENTS, exception.Message
                    , this.SourceListItem.ParentWeb.Url, sourceRootFolder.Url, destinationFolder.Url);
                }
                finally
                {
                    // Clearing these keeps a rule result from this folder out of later dispatches.
                    sourceFolderProcesor = null;
                    EscapeReason = string.Empty;
                    ignoreMigration = false;
                }
            }
        }

        //processing all items in the top level source folder
        private ProcessState ProcessSourceItems(
            SourceList sourceRootFolder
            , SourceList destinationRootFolder
            , ref string sourceUrl
            , ref string sourceItemId
            , ref string sourceItemDisplayvalue
            , ref string errorItemUrl)
        {
            // Each source item becomes the current SourceListItem and its destination item is
            // looked up. When both exist, the pre and post script events run against them; a
            // missing item is reported with code -700 and skipped. ProcessState.None is returned
            // whatever the outcome.
            try
            {
                if (sourceRootFolder.SourceItems.Count > 0)
                {
                    foreach (SourceListItem sourceItem in sourceRootFolder.SourceItems)
                    {
                        try
                        {
                            // ResetItemDetails runs in finally after every item, including those
                            // skipped by continue, because continue inside a try still runs the
                            // finally block.
                            this.SourceListItem = sourceItem;
                            this.destinationListItem = this.GetDestinationListItem(destinationRootFolder, sourceItem);                            
                            if (this.SourceListItem != null && this.destinationListItem != null)
                            {
                                this.CurrentItemURL = this.SourceListItem.Url;
                                this.CurrentItemId = this.destinationListItem.Url;
                                // Both items look up users by login name and compare dates using
                                // the lookup date and time formats joined by a space, so source
                                // and destination values are compared the same way.
                                this.SourceListItem.UserIDQueryType = UserIDQueryType.LoginName;
                                this.destinationListItem.UserIDQueryType = UserIDQueryType.LoginName;
                                this.SourceListItem.DateTimeFormatForComparison = this.ExportSettings.Lookup.DateFormat + Resource.SPACE_SEPARATOR + this.ExportSettings.Lookup.TimeFormat;
                                this.destinationListItem.DateTimeFormatForComparison = this.ExportSettings.Lookup.DateFormat + Resource.SPACE_SEPARATOR + this.ExportSettings.Lookup.TimeFormat;
                                // ScriptContext.Current is given the source web, base type and
                                // time zone before the scripts run.
                                ScriptContext.Current.sourceWeb = this.SourceListItem.ParentWeb;
                                ScriptContext.Current.BaseType = this.SourceListItem.BaseType;
                                ScriptContext.Current.SourceListTimeZone = this.SourceListItem.SourceListTimeZone;
                                // Apply Pre file migration script
                                this.ApplyPreScriptEvents();
                                // Apply post file migration script
                                this.ApplyPostScriptEvents();                                
                            }
                            else
                            {
                                if (this.SourceListItem == null)
                                {
                                    // A null source item clears sourceItemId and reports sourceUrl
                                    // as the error description with code -700. WebPartExists and
                                    // FilterProperties are then called before moving on.
                                    sourceItemId = string.Empty;
                                    this.ReportErrorCode = -700;
                                    this.ErrorDescription = sourceUrl;
                                    this.CurrentStep = Resource.ERROR_SOURCE_ITEM_DETAILS_MISSING;
                                    this.InvokeStep();
                                    this.WebPartExists();
                                    this.CurrentStep = Resource.ERROR_SOURCE_ITEM_DETAILS_CONTINU2;
                                    this.FilterProperties();
                                    continue;
                                }
                                if (this.destinationListItem == null)
                                {
                                    // A missing destination item clears errorItemUrl and fills the
                                    // source path fields, so the reported step names the skipped
                                    // item.
                                    errorItemUrl = string.Empty;
                                    this.SourceFolders = this.SourceListItem.Url;
                                    this.SourceURLPath = this.SourceListItem.Url;
                                    this.SourceItemName = this.SourceListItem.Name;
                                    this.ReportErrorCode = -700;
                                    this.ErrorDescription = Resource.ERROR_DESTINATION_ITEM_DETAILS_MISSING;
                                    this.CurrentStep = Resource.ERROR_DESTINATION_ITEM_DETAILS_CONTINUE;
                                    this.InvokeStep();
                                    this.WebPartExists();
                                    this.FilterProperties();
                                    continue;
                                }
                            }
                        }
                        catch(Exception exception)
                        {
                            // An exception on one item is logged and the loop continues with the
                            // next item.
                            XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_PROCESSING_ITEM, Resource.ERROR
                                        , exception.Message);
                        }
                        finally
                        {
                            ResetItemDetails();
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Catches failures outside the per-item handler, such as enumerating SourceItems.
                XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.ERROR_PROCESSING_ITEM
                            , exception.Message);
            }
            return ProcessState.None;
        }

        /// <summary>
        /// Decides whether a version passes the FileOptions version filter. AllVersions and
        /// NewVersions accept everything, and SpecificVersions checks appVersion against the
        /// inclusive start and end range. LastNVersions accepts only a negative property.
        /// LastNDaysVersions accepts versions modified on or after a point VersionNRange days
        /// before the current UTC time. Any other type is rejected.
        /// </summary>
        internal bool IsVersionApplicable(int property, System.Version appVersion, DateTime lastModifiedDate)
        {
            switch (this.ExportSettings.FileOptions.VersionType)
            {
                case FileOptions.ExportVersionType.AllVersions:
                    return true;
                case FileOptions.ExportVersionType.NewVersions:
                    return true;
                case FileOptions.ExportVersionType.SpecificVersions:                    
                    return (appVersion >= AppVersion.GetVersion(this.ExportSettings.FileOptions.VersionStartRange) && appVersion <= AppVersion.GetVersion(this.ExportSettings.FileOptions.VersionEndRange));
                case FileOptions.ExportVersionType.LastNVersions:
                    return (property < 0);
                case FileOptions.ExportVersionType.LastNDaysVersions:
                    // With VersionNRange 30, the bound is 30 days before now: a lastModifiedDate
                    // 31 days ago gives -1 total days and is rejected, while 29 days ago gives 1
                    // and is accepted. DateTime subtraction ignores Kind, so lastModifiedDate's
                    // ticks are compared directly with the UTC bound.
                    DateTime dateTimeLower = DateTime.UtcNow.AddDays(this.ExportSettings.FileOptions.VersionNRange * -1);
                    TimeSpan timeSpan = lastModifiedDate.Subtract(dateTimeLower);
                    return (timeSpan.TotalDays >= 0);                                                                                
                default:                        
                    return false;
            }
        }

        /// <summary>
        /// Exposes the audience map built by RetrieveAudiences, keyed by lower-case audience name.
        /// </summary>
        public Dictionary<string, SPGlobalAudience> GlobalAudiences
        {
            get
            {
                return globalAudienceCollection;
            }
        }

        /// <summary>
        /// Rebuilds the audience map from the destination when destinationManager allows system
        /// metadata updates; otherwise the existing map is left as is.
        /// </summary>
        internal void RetrieveAudiences()
        {
            if (this.destinationManager != null && this.destinationManager.CanUpdateSystemMetadata)
            {
                // A new map replaces the old one before loading, so a failed load leaves only the
                // entries added before the failure.
                this.globalAudienceCollection = new Dictionary<string, SPGlobalAudience>();
                SPGlobalAudience[] spGlobalAudiences;
                string exceptionMessage;
                try
                {
                    spGlobalAudiences = null;
                    spGlobalAudiences = this.destinationManager.LoadGlobalAudience();
                    if (spGlobalAudiences != null)
                    {
                        foreach (SPGlobalAudience spGlobalAudience in spGlobalAudiences)
                        {
                            // Names are lower-cased with the invariant culture so lookups in
                            // ValidateAndConvertAudienceNameToID match regardless of case.
                            // Dictionary.Add throws on a repeated name, which ends loading through
                            // the catch below.
                            globalAudienceCollection.Add(spGlobalAudience.AudienceName.ToLowerInvariant(), spGlobalAudience);
                        }
                    }
                }
                catch (Exception exception)
                {
                    // The message names the destination item's web URL.
                    exceptionMessage = Resource.ERROR_SHAREPOINT_AUDIENCES + this.destinationListItem.ParentWeb.Url + Resource.BACKWARD_SLASH;
                    XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.FORMAT_DOUBLE, exceptionMessage, exception.Message);
                }
            }
        }

        /// <summary>
        /// Sorts each entry of an audience value into user accounts, global audience IDs and
        /// directory paths, tried in that order. Entries that none of these resolve are returned
        /// joined by COMMA_DELIMT_STRING. accountNames receives audience IDs, then directory paths,
        /// then user names, separated by AUDIENCE_TYPE_DELIMITER.
        /// </summary>
        internal string ValidateAndConvertAudienceNameToID(string audieneceValueToConvert, out string accountNames)
        {
            string exceptionMessage = Pelvera.XPlica.Utilities.NOT_APPLICABLE;
            string containUsers = string.Empty;
            string containGroups = string.Empty;
            string containAudience = string.Empty;
            string reportString = string.Empty;

            List<string> values = new List<string>();
            List<string> individualAudience = new List<string>();

            try
            {
                // A value wrapped in ASC_DELIMT_STRING at both ends is split by
                // Utilities.ExtractMultipleValues; anything else is split on semicolons. A null
                // input throws here and is logged, leaving values empty.
                if (audieneceValueToConvert.StartsWith(ApplicationConstants.ASC_DELIMT_STRING) && audieneceValueToConvert.EndsWith(ApplicationConstants.ASC_DELIMT_STRING))
                {
                    values.AddRange(Utilities.ExtractMultipleValues(audieneceValueToConvert));
                }
                else
                {
                    values.AddRange(audieneceValueToConvert.Split(';'));
                }
            }
            catch (Exception exception)
            {
                XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.FORMAT_AUDIENCE_ERROR, Resource.ERROR_AUDIENCES_PARSE, exception.Message);
            }

            try
            {
                // Each pass loops over a snapshot because matched entries are removed from values
                // inside the loop, which enumerating the list directly would not allow.
                string[] temp = values.ToArray();
                foreach (string value in temp)
                {
                    exceptionMessage = Pelvera.XPlica.Utilities.NOT_APPLICABLE;
                    if (value.Trim() != string.Empty)
                    {
                        // A result other than NOT_APPLICABLE means the entry is a valid account.
                        // It is removed from values so later passes never treat it as an audience
                        // or group.
                        exceptionMessage = this.destinationListItem.ParentWeb.ValidateUserAccount(value.Trim());

                        if (exceptionMessage != Pelvera.XPlica.Utilities.NOT_APPLICABLE)
                        {
                            values.Remove(value);
                            // Every user name is followed by COMMA_SEPARATOR, so a non-empty
                            // containUsers ends with a separator.
                            containUsers += value.Trim() + Resource.COMMA_SEPARATOR;
                        }
                        else
                        {
                            // Unmatched entries are kept as unresolved unless a later pass
                            // resolves them.
                            individualAudience.Add(value);
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.FORMAT_AUDIENCE_ERROR, Resource.ERROR_OLD_AUDIENCES_VALIDATE, exception.Message);
            }

            try
            {
                // Audience IDs are only resolved once RetrieveAudiences has built the map.
                if (this.globalAudienceCollection != null)
                {
                    string[] temp = values.ToArray();
                    foreach (string value in temp)
                    {
                        exceptionMessage = Pelvera.XPlica.Utilities.NOT_APPLICABLE;
                        if (value.Trim() != string.Empty)
                        {
                            // Matching uses the lower-cased, trimmed entry, because the map keys
                            // are lower-cased names.
                            string audienceKey = value.ToLowerInvariant().Trim();
                            if (this.globalAudienceCollection.ContainsKey(audienceKey))
                            {
                                exceptionMessage = this.globalAudienceCollection[audienceKey].AudienceID;
                            }
                            if (exceptionMessage != Pelvera.XPlica.Utilities.NOT_APPLICABLE)
                            {
                                // A resolved entry leaves both the unresolved list and values, and
                                // its ID is appended with COMMA_SEPARATOR between IDs.
                                if (individualAudience.Contains(value))
                                {
                                    individualAudience.Remove(value);
                                }
                                values.Remove(value);
                                if (string.IsNullOrEmpty(containAudience))
                                {
                                    containAudience = exceptionMessage.Trim();
                                }
                                else
                                {
                                    containAudience = containAudience + Resource.COMMA_SEPARATOR + exceptionMessage.Trim();
                                }
                            }
                            else
                            {
                                if (!individualAudience.Contains(value))
                                {
                                    individualAudience.Add(value);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.FORMAT_AUDIENCE_ERROR, Resource.ERROR_NEW_AUDIENCES_VALIDATE, exception.Message);
            }

            try
            {
                // The directory pass runs under the same destinationManager check as
                // RetrieveAudiences.
                if (this.destinationManager != null && this.destinationManager.CanUpdateSystemMetadata)
                {
                    string[] temp = values.ToArray();
                    foreach (string value in temp)
                    {
                        exceptionMessage = Pelvera.XPlica.Utilities.NOT_APPLICABLE;
                        if (value.Trim() != string.Empty)
                        {
                            // A non-empty path resolves the entry. When the path begins with
                            // Resource.LDAP_SLASH, ignoring case, its first seven characters are
                            // dropped before it is added.
                            exceptionMessage = this.destinationManager.GetADsPath(value.Trim());

                            if (!string.IsNullOrEmpty(exceptionMessage))
                            {
                                if (exceptionMessage.StartsWith(Resource.LDAP_SLASH, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    exceptionMessage = exceptionMessage.Substring(7);
                                }

                                if (individualAudience.Contains(value))
                                {
                                    individualAudience.Remove(value);
                                }
                                values.Remove(value);
                                if (string.IsNullOrEmpty(containGroups))
                                {
                                    containGroups = exceptionMessage.Trim();
                                }
                                else
                                {
                                    // Group paths are joined with SEMI_COLON_SEPARATOR, unlike the
                                    // comma-joined audience IDs.
                                    containGroups = containGroups + Resource.SEMI_COLON_SEPARATOR + exceptionMessage.Trim();
                                }
                            }
                            else
                            {
                                if (!individualAudience.Contains(value))
                                {
                                    individualAudience.Add(value);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // A failure in any pass is logged, and the remaining passes still run with the
                // entries left in values.
                XPlicaLog.GetInstance().WriteToLog(Resource.FORMAT_ERROR, Resource.FORMAT_AUDIENCE_ERROR, Resource.ERROR_ACTIVEDIRECTORY_USERS, exception.Message);
            }

            // Both delimiters are always written, so empty parts still hold their positions. For
            // example, audience ID a1, no groups and user x give a1, delimiter, delimiter, then x
            // followed by COMMA_SEPARATOR.
            reportString = string.Empty;
            if (!string.IsNullOrEmpty(containAudience))
            {
                reportString += containAudience;
            }
            reportString += ApplicationConstants.AUDIENCE_TYPE_DELIMITER;
            if (!string.IsNullOrEmpty(containGroups))
            {
                reportString += containGroups;
            }
            reportString += ApplicationConstants.AUDIENCE_TYPE_DELIMITER;
            if (!string.IsNullOrEmpty(containUsers))
            {
                reportString += containUsers;
            }

            accountNames = reportString;

            // Unresolved entries keep their original, untrimmed text.
            return string.Join(ApplicationConstants.COMMA_DELIMT_STRING, individualAudience.ToArray());
        }   
    }    
}    
