/*
 * Drives one export run from a source site to a file-system destination and tracks what it
 * imported. RunTask loads the task settings, resolves stored or inherited credentials for
 * scheduled runs, copies the settings files into the task history folder, calls ExecuteTask and
 * turns exportResult into a RunTaskResult. RunTaskInternal makes sure the destination folder (and,
 * in build-path mode, a build sub-folder) exists, reads the object at the source path and hands it
 * to the folder, item or list-root handler by its remote type. DoFinalCleanUp disposes the
 * connections and sockets, writes the imported-items table, closes the metadata connections and
 * turns Complete into Incomplete when objects were skipped. The helpers load lookup and batch
 * metadata, read server folders and paths, build the method definition and keep an imported-items
 * table keyed by destination path, sharing m_taskSettings, lastError, numberOfObjectsSkipped and
 * exportResult.
 */
#region usings
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Reflection;
using System.Net;
using System.Web;
using Pelvera.Exporting.Engine;
using Pelvera.Office.SharePoint.Remoting;
using Pelvera.Office.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Logging;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.Model;

#endregion

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// The main task runner class that will execute all the operation like 
    /// export, migration of documents and the metadata from SharePoint to 
    /// SharePoint .
    /// </summary>
    /// <! --The class implements the interface defined in XPlica 
    /// Export Engine. -->
    public partial class TaskRunnerCore : TaskRunnerBase, IRunTask
    {
        /// <summary>
        /// Characters that LoadImportedItems refuses in a file name. The name is formatted into the
        /// select query text, so a name containing any of these is never queried and its rows are
        /// not loaded.
        /// </summary>
        private static readonly char[] InvalidTableNameChars = { '[', ']', '`', ';', '"' };

        #region runTaskMethods

        /// <summary>
        /// Runs only for the two export modes; any other ApplicationMode skips the switch and
        /// returns true. Returns false only when the destination or build folder can't be found or
        /// created. A missing source object still returns true, with TaskStatus -3. The export
        /// outcome itself is left in exportResult.
        /// </summary>
        internal bool RunTaskInternal()
        {
            // Handle on the destination folder. Every exit from the export branch disposes it and
            // sets it to null.
            RemoteFolderMetadata streamWithSize = null;

            TaskRunnerEventSource.BuildEventDictionary(false);

            RemoteObjectType retType;
            object retValue;

            switch (ApplicationMode)
            {
                case TaskRunnerCore.ApplicationMethod.ExportToFileSystem:
                case TaskRunnerCore.ApplicationMethod.ExportToBuildPath:
                    {
                        this.FinishMessage = TaskRunnerConstants.ExportDestinationPathExistsCheckMessage;
                        SetFinishPercent();

                        #region Check if export destination folder exists. Create .

                        // The returned object reports whether the destination path exists and
                        // later supplies its folder path and serves as the parent for the export.
                        streamWithSize = destinationConnection.ReadMethod(exportDestinationPath);

                        if ( (!streamWithSize.ReadMethodPathExists() ) )
                        {
                            
                            // A missing destination is created only when CreateUnavailableFolders
                            // is set. If creation fails, or the option is off, the task ends with
                            // TaskStatus -2, a reason and description, and an updated summary. The
                            // two cases use different reason texts.
                            if ( m_taskSettings.FolderOptions.CreateUnavailableFolders)
                            {
                                // Passed by ref, so creation can replace the handle. All later
                                // steps use whatever handle it leaves.
                                if ( !CreateSourcePathInFileSystem(ref streamWithSize))
                                {
                                    
                                    this.TaskStatus = -2;
                                    this.lastError = TaskRunnerConstants.TaskReasonSourcePathCouldNotBeAccessed;
                                    this.ErrorDescription = TaskRunnerConstants.TaskReasonSourcePathCouldNotBeAccessedDesc;
                                    UpdateTaskSummary();
                                    streamWithSize.Dispose() ;
                                    streamWithSize = null;
                                    return ( false ) ;

                                }
                               
                            }
                            else
                            {
                                // Without permission to create folders, a missing destination ends
                                // the task at once with the exception variant of the reason.
                                this.TaskStatus = -2;
                                this.lastError = TaskRunnerConstants.TaskReasonSourcePathCouldNotBeAccessedException;
                                this.ErrorDescription = TaskRunnerConstants.TaskReasonSourcePathCouldNotBeAccessedDescException;
                                UpdateTaskSummary();
                                streamWithSize.Dispose() ;
                                streamWithSize = null;
                                return ( false );
                            }
                        }

                        
                        
                        // Build-path mode puts the export one level below the destination folder.
                        // An empty phaseBuildPath skips this, and the export goes straight into
                        // the destination folder.
                        if ( ( ApplicationMode == TaskRunnerCore.ApplicationMethod.ExportToBuildPath )
                                && !string.IsNullOrEmpty( phaseBuildPath ))
                        {

                            string buildPath = phaseBuildPath;

                            // The folder path is read before the handle is disposed on the next
                            // line. The handle is then replaced by one for the build sub-folder.
                            string pathWhereReadMethodMustBeCreated = streamWithSize.GetFolderPath();

                            streamWithSize.Dispose();

                            // One leading and one trailing separator are stripped, so the join
                            // below has exactly one separator. For example, "/B/" becomes "B", and
                            // a destination folder F becomes F, separator, B.
                            if(buildPath.StartsWith( StringConstants.stfSlash ))
                            {
                                buildPath = buildPath.Substring(1);
                            }

                            if ( buildPath.EndsWith ( StringConstants.stfSlash ) )
                            {
                                buildPath = buildPath.Substring(0 , buildPath.Length - 1);
                            }

                            pathWhereReadMethodMustBeCreated = pathWhereReadMethodMustBeCreated + StringConstants.stfSlash + buildPath ;


                            streamWithSize = destinationConnection.ReadMethod(pathWhereReadMethodMustBeCreated);

                            PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelDebug, TaskRunnerConstants.TaskFlowEntrypointExpBuildNode, pathWhereReadMethodMustBeCreated);

                            // Unlike the destination folder, a missing build sub-folder is always
                            // created, whatever CreateUnavailableFolders says. Failure ends the
                            // task with TaskStatus -2 and the build-path reason.
                            if (!streamWithSize.ReadMethodPathExists())
                            {
                                if (!CreateSourcePathInFileSystem(ref streamWithSize))
                                {

                                    this.TaskStatus = -2;
                                    this.lastError = TaskRunnerConstants.TaskReasonBuildPathCouldNotBeAccessed;
                                    this.ErrorDescription = TaskRunnerConstants.TaskReasonSourcePathCouldNotBeAccessedDesc;
                                    UpdateTaskSummary();
                                    
                                    streamWithSize.Dispose() ;
                                    streamWithSize = null;
                                    return (false);

                                }
                            }
                        }
                        #endregion Check if import destination folder exists. Create.


                        this.FinishMessage = TaskRunnerConstants.SpObjectDetailAvailableMessage;
                        SetFinishPercent();
                        
                        #region Get an object by passing Source Path as the read method.

                        // retType starts as Unknown before the ref call. A type the branches below
                        // don't match falls to the final else and is reported as not available.
                        retType = RemoteObjectType.Unknown ; 
                        retValue = sourceConnection.UrlHandler().ReadMethod(spExportSourcePath , ref retType);

                        TaskRunnerEventSource.BuildEventDictionary( false ) ;
                        PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelDebug, TaskRunnerConstants.ImportReadObjectTypeResult, retType.ToString()); 
                       
                        // Dispatch by what the source path points at. Libraries go to folder
                        // handling, a single item to item handling, and the drop-off library kind
                        // to list-root handling. Anything else is a failure.
                        if (retType == RemoteObjectType.WSLibrary || retType == RemoteObjectType.RomLibrary)
                        {
                            #region Search for Folder in Source Path
                            ProcessIndexMax = 1;
                            ProcessIndex = 0;

                            RemoteFolderMetadata remoteFolderMetaData = null;
                            bool isDataFromExportPageSorted = false;

                            // Exact type comparison, so subclasses don't match. If retValue is
                            // neither type, remoteFolderMetaData stays null and is passed on as
                            // null.
                            if (retValue.GetType().Equals(typeof(RemoteFolderMetadata)))
                            {
                                remoteFolderMetaData = retValue as RemoteFolderMetadata;

                            }
                            else if (retValue.GetType().Equals(typeof(SPRemoteFolderItems)))
                            {
                                SPRemoteFolderItems spRemoteFolderItems = retValue as SPRemoteFolderItems;
                                // Items read through the folder-items type are turned into folder
                                // metadata. The sorted flag tells HandleFolderOperation that this
                                // path was taken.
                                remoteFolderMetaData = spRemoteFolderItems.GetRemoteFolderMetadataFromRemoteItems();
                                spRemoteFolderItems = null;
                                isDataFromExportPageSorted = true;

                            }

                            // The source path relative to the context web is found by dropping the
                            // web path and one separator character. For example, web "/sites/a"
                            // and source "/sites/a/Docs/Sub" give "Docs/Sub". CreateRootFolder
                            // decides whether the top folder itself is recreated under the
                            // destination.
                            HandleFolderOperation(remoteFolderMetaData, spExportSourcePath.Substring(sourceConnection.UrlHandler().GetContextWebPath().Length + 1), streamWithSize, m_taskSettings.FolderOptions.CreateRootFolder, isDataFromExportPageSorted ,   1);


                            // Precedence of the outcome: a stop from CanContinueExport wins over
                            // cancellation, and cancellation wins over the license limit. Only
                            // when none applies is the run Complete. All three type branches use
                            // the same chain.
                            if (!this.CanContinueExport)
                            {
                                exportResult = TaskRunnerCore.ExportResult.CouldntContinue;
                            }
                            else if (this.IsTaskCancelled)
                            {
                                exportResult = TaskRunnerCore.ExportResult.InCompleteByCancellation;
                            }
                            else if (!(LicenseChecker.IsWithinLicenseLimit()))
                            {
                                exportResult = TaskRunnerCore.ExportResult.InCompleteByEvalLimit;
                            }
                            else
                            {
                                exportResult = TaskRunnerCore.ExportResult.Complete;
                            }
                            #endregion


                        }  //import physical file / item.
                        else if (retType == RemoteObjectType.WSItem )
                        {
                            ProcessIndexMax = 1;
                            ProcessIndex = 0;


                            // The item is handled only while CanProceed holds, that is, within the
                            // license limit, not stopped and not cancelled. It is disposed either
                            // way.
                            ListItemMetadata listItemMetaData = retValue as ListItemMetadata;

                                if (CanProceed)
                                {
                                    HandleItemOperation(listItemMetaData, streamWithSize, 1);
                                }

                                listItemMetaData.Dispose();
                                listItemMetaData = null;
                                retValue = null;

                                if (!this.CanContinueExport)
                                {
                                    exportResult = TaskRunnerCore.ExportResult.CouldntContinue;
                                }
                                else if (this.IsTaskCancelled)
                                {
                                    exportResult = TaskRunnerCore.ExportResult.InCompleteByCancellation;
                                }
                                else if (!(LicenseChecker.IsWithinLicenseLimit()))
                                {

                                    exportResult = TaskRunnerCore.ExportResult.InCompleteByEvalLimit;
                                }
                                else
                                {
                                    exportResult = TaskRunnerCore.ExportResult.Complete;
                                }

                            
                        }
                        else if(retType == RemoteObjectType.WSLibraryDropOffKind)
                        {
                            ProcessIndexMax = 1;
                            ProcessIndex = 0;

                            // The drop-off library kind follows the same pattern as a single item:
                            // handle it if CanProceed holds, dispose it, then work out the
                            // outcome.
                            ListRootFolderMetadata dataContainer = retValue as ListRootFolderMetadata;

                            
                            if (CanProceed)
                            {
                                HandleListRootFolderOperation(dataContainer, streamWithSize, 1);
                            }

                            dataContainer.Dispose();
                            dataContainer = null;
                            retValue = null;

                            
                            if (!this.CanContinueExport)
                            {
                                exportResult = TaskRunnerCore.ExportResult.CouldntContinue;
                            }
                            else if (this.IsTaskCancelled)
                            {
                                exportResult = TaskRunnerCore.ExportResult.InCompleteByCancellation;
                            }
                            else if (!(LicenseChecker.IsWithinLicenseLimit()))
                            {
                                exportResult = TaskRunnerCore.ExportResult.InCompleteByEvalLimit;
                            }
                            else
                            {
                                exportResult = TaskRunnerCore.ExportResult.Complete;
                            }

                        }
                        else
                        {
                            //object does not exist in source path specified. Export failed.
                            //Update task summary.
                            this.TaskStatus = -3;
                            // Only TaskStatus and ErrorDescription are set here. lastError and
                            // exportResult keep their earlier values, and the method still returns
                            // true.
                            this.ErrorDescription = TaskRunnerConstants.TaskReasonRemoteObjectNotAvailableAtExportSource;
                            UpdateTaskSummary();
                        }

                        
                        // Releases the destination handle for every source-type branch, including
                        // the not-available case.
                        streamWithSize.Dispose();
                        streamWithSize = null;
                        #endregion Get an object by passing Source Path as the read method.
                    }
                    break;
            }

        


            return true;
        }

        /// <summary>
        /// Order matters. The timestamp override and the temp-folder cleanup need both connections,
        /// so they run before either connection is disposed. The authentication details are saved
        /// from methodDefinition before the destination connection goes. The final status check
        /// runs last, so it sees every skip counted earlier.
        /// </summary>
        internal override void DoFinalCleanUp()
        {

            if (sourceConnection != null && destinationConnection != null)
            {
                OverrideTimStampInItemsImportedToDestination(sourceConnection, destinationConnection);
                CleanUpTempFolder();
            }


            if (sourceConnection != null)
            {
                sourceConnection.Dispose();
                sourceConnection = null;
            }

            if (destinationConnection != null)
            {
                UpdateAuthenticationDetailsInConfig(methodDefinition, m_destination);
                destinationConnection.Dispose();
                destinationConnection = null;
            }

            if( socketSender != null)
            {
                socketSender.Dispose();
                socketSender = null;
            }

            if (socketListener != null)
            {
                socketListener.Dispose();
                socketListener = null;
            }

            
            // Imported items are written only when the table was created, for example by
            // InitializeImportedItemsTable.
            if (importedItemsTable != null)
                WriteImportedItems(importedItemsFolder, exportJobID);

            // Errors while closing are logged and swallowed, so the final status update below
            // still runs.
            try
            {
                m_taskSettings.ExportItems.CloseConnection();

                // The lookup connection is closed only in build-path mode when the batch file is
                // also used as the lookup file. In all other cases only the export-items
                // connection is closed here.
                if ((ApplicationMode == ApplicationMethod.ExportToBuildPath) && m_taskSettings.IsBatchFileUsedAsLookupFile)
                {
                    m_taskSettings.Lookup.CloseConnection();
                }
            }
            catch (Exception ex)
            {
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.sysTraceLevelSuccessFailure, TaskRunnerConstants.TaskFlowException, ex.Message);
            }


            #region Update Final Status
            // Any skipped object turns a complete run into Incomplete. For example, Complete with
            // 3 skipped becomes Incomplete, while CouldntContinue with 3 skipped stays as it is.
            if ((ExportResult.Complete == exportResult) && numberOfObjectsSkipped > 0)
            {
                exportResult = TaskRunnerCore.ExportResult.Incomplete;
            }

            #endregion

        }



        /// <summary>
        /// Starts from RunTaskFailed, so any exception, and any exportResult without a case below
        /// (such as Incomplete), returns RunTaskFailed. Exceptions are logged and not rethrown.
        /// </summary>
        public RunTaskResult RunTask(bool isScheduledRun)
        {
            RunTaskResult retValue = Pelvera.XPlica.Exporting.RunTaskResult.RunTaskFailed;

            try
            {
                TaskRunnerEventSource.BuildEventDictionary(TaskRunnerConstants.TaskFlowBeginEvent, string.Empty, string.Empty, 0, 0 );

                //check existence of temp folder used by xplica to perform export.
                //create if not there.
                if (!System.IO.Directory.Exists(TaskHistoryPathInTempFolder))
                {
                    // The history folder must exist before the settings files are copied into it.
                    // Those copies append file names straight to TaskHistoryPathInTempFolder, so
                    // that value must end with a separator for the files to land inside the
                    // folder.
                    System.IO.Directory.CreateDirectory(TaskHistoryPathInTempFolder);
                }

                //load task settings object from xml file.
                m_taskSettings = TaskSettings.CreateInstance(m_exportJobSettingsFile, ApplicationMode);

                // Only scheduled runs reload credentials from stored profiles. The inherited case
                // comes after the source assignment, so the destination picks up a source profile
                // loaded in this call.
                if (isScheduledRun)
                {
                    if (m_taskSettings.SourceSite.UserContextType == SiteCredentialType.UseStoredProfile)
                    {
                        m_source = StoredProfileManager.GetCredentialsFromProfile(m_taskSettings.SourceSite.UserContextName);
                    }

                    if (m_taskSettings.DestinationSite.UserContextType == SiteCredentialType.UseStoredProfile)
                    {
                        m_destination = StoredProfileManager.GetCredentialsFromProfile(m_taskSettings.DestinationSite.UserContextName);
                    }

                    if (m_taskSettings.DestinationSite.UserContextType == SiteCredentialType.UseInherited)
                    {
                        m_destination = m_source;
                    }
                }

                PopulateUserName();
                

                //write the settings used by export engine to the task history.

                System.IO.File.Copy(m_taskSettings.GetAppConfigSyncTemplateXml(), TaskHistoryPathInTempFolder + TaskRunnerConstants.AppConfigXmlFileName);


                // The rule and method definition files are copied only when present. File.Copy
                // without overwrite throws if the target already exists, which ends in the catch
                // with RunTaskFailed.
                if (System.IO.File.Exists(m_taskSettings.GetRuleDefinitionXmlPath()))
                {
                    System.IO.File.Copy(m_taskSettings.GetRuleDefinitionXmlPath(), TaskHistoryPathInTempFolder + TaskRunnerConstants.XmlRuleDefinitionsFileName);
                }

                if (System.IO.File.Exists(m_taskSettings.GetMethodDefinitionXmlPath()))
                {
                    System.IO.File.Copy(m_taskSettings.GetMethodDefinitionXmlPath(), TaskHistoryPathInTempFolder + TaskRunnerConstants.XmlMethodDefinitionsFileName);
                }

                // exportResult is read right after ExecuteTask returns to choose the return value.
                ExecuteTask();

                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.sysTraceLevelSuccessFailure, TaskRunnerConstants.TaskFlowEndRunTaskWithResult, exportResult.ToString());

                switch (exportResult)
                {
                    //complete
                    case TaskRunnerCore.ExportResult.Complete:
                        {
                            retValue = RunTaskResult.RunTaskCompleteSuccess;
                        }
                        break;
                    case TaskRunnerCore.ExportResult.InCompleteByCancellation:
                        {
                            retValue = RunTaskResult.RunTaskIncompleteDueToCancellation;
                        }
                        break;
                    case TaskRunnerCore.ExportResult.InCompleteByEvalLimit:
                        {
                            retValue = RunTaskResult.RunTaskIncompleteDueToEvalLimit;
                        }
                        break;
                    case TaskRunnerCore.ExportResult.CouldntContinue:
                        {
                            retValue = RunTaskResult.RunTaskFailed;
                        }
                        break;
                }

                // 100 percent is reported only on the path without an exception.
                this.FinishPercent = 100;

                SetFinishPercent();
            }
            catch (Exception ex)
            {
                // The settings file path is logged with the message to identify which task failed.
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.sysTraceLevelSuccessFailure, TaskRunnerConstants.TaskFlowEndRunTaskWithResult, this.m_exportJobSettingsFile, ex.Message);
            }

            PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.sysTraceLevelSuccessFailure, TaskRunnerConstants.TaskFlowEndRunTaskWithResult, retValue.ToString());

            return retValue;

        }


        /// <summary>
        /// Sets the cancel flag, releases the thread lock and sends a cancel request to the source
        /// side, in that order. Always returns false, even when every step succeeds. Any exception
        /// is only logged.
        /// </summary>
        public bool CancelTask()
        {
            try
            {
                m_bCancelled = true;
                threadLocker.ExitThread(false);
                sourceRequestHandler.LocateSendHandler(RequestType.CancelExport);
            }
            catch (Exception ex)
            {
                PluginManager.GetInstance().WriteToLog(this.GetType().ToString(), MethodBase.GetCurrentMethod().Name, ex.Message);
            }

            return false;
        }

                #endregion
        #region utility methods

        /// <summary>
        /// Returns the user name when it is set, otherwise the given string.
        /// </summary>
        /// <param name="myStr">String in</param>
        /// <returns>Trimmed string</returns>
        private string ApplyACSettingsAndTrim(string myStr)
        {
            // A non-empty UserName replaces the input entirely, and the input is used only when
            // UserName is empty. In that case myStr must not be null, since Trim is called on it.
            string strOut = myStr;

            if (!string.IsNullOrEmpty(UserName))
            {
                strOut = UserName;
            }

            return strOut.Trim();
        }

        /// <summary>
        /// Same result as ApplyACSettingsAndTrim: UserName when it is set, otherwise the trimmed
        /// input.
        /// </summary>
        private string NoACTrim(string myStr)
        {
            string strOut = myStr;

            if (!string.IsNullOrEmpty(UserName))
            {
                strOut = UserName;
            }

            return strOut.Trim();
        }


        /// <summary>
        /// A maxLength of zero or less means no limit. For example, ("abcdef", 4) gives "abcd",
        /// ("abc", 4) gives "abc" and ("abcdef", 0) gives "abcdef".
        /// </summary>
        private string ValidateStringLenLPBack(string str, int maxLength)
        {
            if (str.Length <= maxLength || maxLength <= 0)
            {
                return str;
            }
            else
            {
                return str.Substring(0, maxLength);
            }
        }



        /// <summary>
        /// Checks the lookup file and sheet, then keeps the content table and the columns to
        /// import. If the check returns false without throwing, the method returns false and
        /// m_lookupStatus is left unchanged. An exception counts as a skipped object, which later
        /// turns a Complete run into Incomplete, and records a status.
        /// </summary>
        bool LocateAndLoadExportMetaFromLookup()
        {
            try
            {
                if (m_taskSettings.Lookup.IsValidMetadataTable(m_taskSettings.Lookup.MetadataFile, m_taskSettings.Lookup.MetadataSheet))
                {



                    m_lookupStatus = TaskRunnerConstants.LookupStatusSuccess;
                    m_lookupData = m_taskSettings.Lookup.ContentTable;
                    m_lookupDataColumns = new List<DataColumn>();

                    MetadataOptions mo = m_taskSettings.Lookup.MetadataOption;

                    switch (mo)
                    {
                        case MetadataOptions.ImportAll:
                            // ImportAll takes every column of the lookup table.
                            foreach (DataColumn dc in m_lookupData.Columns)
                                m_lookupDataColumns.Add(dc);
                            break;
                        case MetadataOptions.ImportSelected:
                            // ImportSelected looks up each name. The DataColumnCollection indexer
                            // gives null for a name not in the table, so the list can then hold
                            // null entries.
                            foreach (string colName in m_taskSettings.Lookup.Columns)
                                m_lookupDataColumns.Add(m_lookupData.Columns[colName]);
                            break;
                        case MetadataOptions.IgnoreSelected:
                            // IgnoreSelected keeps every column whose name is not in
                            // m_taskSettings.Metadata.Columns. That is a different list from the
                            // Lookup.Columns used by ImportSelected.
                            foreach (DataColumn dc in m_lookupData.Columns)
                            {
                                if (m_taskSettings.Metadata.Columns.IndexOf(dc.ColumnName) == -1) //if item is not in ignore selected
                                    m_lookupDataColumns.Add(dc);
                            }
                            break;
                    }

                    return true;
                }
            }
            catch (Exception ex)
            {
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.sysTraceLevelSuccessFailure, TaskRunnerConstants.ExportLookupFileValidationException, ex.Message);

                ++this.numberOfObjectsSkipped;
                // The status tells a missing file apart from other failures, which keep the
                // trimmed exception message.
                if (!System.IO.File.Exists(m_taskSettings.Lookup.MetadataFile))
                {
                    m_lookupStatus = TaskRunnerConstants.ExportMetaLookupFileDoesNotExist;
                }
                else
                {
                    m_lookupStatus = ex.Message.Trim();
                }

            }

            return false;
        }



        /// <summary>
        /// Paged variant. Paginate is switched on before the check and stays on even when loading
        /// fails. maxRecCount is 0 unless the check fills it. Column selection and error handling
        /// match the overload without a count.
        /// </summary>
        bool LocateAndLoadExportMetaFromLookup(out long maxRecCount)
        {
            maxRecCount = 0;
            m_taskSettings.Paginate = true;

            try
            {
                if (m_taskSettings.Lookup.IsValidMetadataTable(m_taskSettings.Lookup.MetadataFile, m_taskSettings.Lookup.MetadataSheet, out maxRecCount))
                {



                    m_lookupStatus = TaskRunnerConstants.LookupStatusSuccess;
                    m_lookupData = m_taskSettings.Lookup.ContentTable;
                    m_lookupDataColumns = new List<DataColumn>();

                    MetadataOptions mo = m_taskSettings.Lookup.MetadataOption;

                    switch (mo)
                    {
                        case MetadataOptions.ImportAll:
                            foreach (DataColumn dc in m_lookupData.Columns)
                                m_lookupDataColumns.Add(dc);
                            break;
                        case MetadataOptions.ImportSelected:
                            foreach (string colName in m_taskSettings.Lookup.Columns)
                                m_lookupDataColumns.Add(m_lookupData.Columns[colName]);
                            break;
                        case MetadataOptions.IgnoreSelected:
                            foreach (DataColumn dc in m_lookupData.Columns)
                            {
                                if (m_taskSettings.Metadata.Columns.IndexOf(dc.ColumnName) == -1) //if item is not in ignore selected
                                    m_lookupDataColumns.Add(dc);
                            }
                            break;
                    }

                    return true;
                }
            }
            catch (Exception ex)
            {
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.sysTraceLevelSuccessFailure, TaskRunnerConstants.ExportLookupFilePageValidationException, ex.Message);

                ++this.numberOfObjectsSkipped;
                if (!System.IO.File.Exists(m_taskSettings.Lookup.MetadataFile))
                {
                    m_lookupStatus = TaskRunnerConstants.ExportMetaLookupFileDoesNotExist;
                }
                else
                {
                    m_lookupStatus = ex.Message.Trim();
                }

            }

            return false;
        }

        bool LocateAndLoadExportMetaFromBatch()
        {
            try
            {
                // On success the record count is kept in m_batchFileRecordCount.
                if (m_taskSettings.ExportItems.IsValidMetadataTable(m_taskSettings.BatchOptions.BatchFileName, m_taskSettings.BatchOptions.BatchSheetName, out m_batchFileRecordCount))
                {
                    m_batchFileStatus = TaskRunnerConstants.LookupStatusSuccess;
                    return true;
                }
                else
                {
                    // Any file that fails the check gets the does-not-exist status, whether the
                    // file is missing or only invalid.
                    m_batchFileStatus = TaskRunnerConstants.ExportBatchFileDoesNotExist;

                    PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelDebug, TaskRunnerConstants.ExportBatchFileValidationException, TaskRunnerConstants.BatchOptionsNotAvailableOrInvalid);
                }

            }
            catch (Exception ex)
            {
                // Like the lookup loaders, an exception counts as a skipped object. A missing file
                // is reported with the lookup file's does-not-exist status.
                ++this.numberOfObjectsSkipped;
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelDebug, TaskRunnerConstants.ExportBatchFileValidationError, ex.Message);

                if (!System.IO.File.Exists(m_taskSettings.BatchOptions.BatchFileName))
                {
                    m_batchFileStatus = TaskRunnerConstants.ExportMetaLookupFileDoesNotExist;
                }
                else
                {
                    m_batchFileStatus = ex.Message.Trim();
                }
            }

            return false;
        }

        private bool IsRomWSAccessible
        {
            get
            {
                // True only after ReadServerFolder has built a data component for a destination
                // web and that component can update system metadata.
                return ((romWSReference != null) && (romWSReference.CanUpdateSystemMetadata));
            }
        }

        /// <summary>
        /// Reads a folder and returns it configured for date-time format and login-name user
        /// queries, or null on any failure with lastError set. As side effects, it keeps the web as
        /// sourceWS or exportWS when the path is the web itself. For destinations on SharePoint
        /// 2007 or later, it also replaces romWSReference and marks whether the folder is the
        /// drop-off library.
        /// </summary>
        SPRemoteFolderItems ReadServerFolder(string serverOrClientFolderPath, RemoteClientGateway spClientGateway, SharePointEnvironment env)
        {
            RemoteSPMethodsCore webWhereFolderExists = null;
            
            SPRemoteFolderItems readResult = null;

            string smtpPathFromWS = string.Empty;  

            string webRelativePath = "";
             
            string serverPath = serverOrClientFolderPath;
             
            char[] slashes = {'/' , '\\'} ;

            // Trailing separators are removed so the path can equal the context web path in the
            // comparisons below. For example, "/sites/a/" becomes "/sites/a".
            serverPath = serverPath.TrimEnd(slashes);

            try
            {

                webWhereFolderExists = spClientGateway.GetWebForPath(serverPath, ref webRelativePath);

                webWhereFolderExists.ConfigureWSCredentialBasedOnEnvironment(m_taskSettings.Metadata.FillInFieldAppendType);

                readResult = webWhereFolderExists.ReadFolder(serverPath);

                // Case-insensitive match of the folder path with its web's path. A kept web is
                // excluded from disposal in the finally block and lives on in sourceWS or
                // exportWS.
                if ((env == SharePointEnvironment.SourceSharePoint) && (string.Equals(webWhereFolderExists.GetContextWebPath(), serverPath, StringComparison.InvariantCultureIgnoreCase)))
                {
                    sourceWS = webWhereFolderExists;
                    isSourceSameAsContext = true;
                }
                else if ((env == SharePointEnvironment.DestinationSharePoint) && (string.Equals(webWhereFolderExists.GetContextWebPath(), serverPath, StringComparison.InvariantCultureIgnoreCase)))
                {
                    isContextSite = true;
                    exportWS = webWhereFolderExists;
                }

                if (readResult != null)
                {

                    if ((webWhereFolderExists.GetWebVersion().GetMajorVersion() >= SharePointVersion.SharePoint2007) && (env == SharePointEnvironment.DestinationSharePoint))
                    {
                        try
                        {
                            readResult.ConfigureWSCredentialBasedOnEnvironment(m_taskSettings.Metadata.FillInFieldAppendType);

                            // The previous component is disposed before being replaced, so only
                            // one is held at a time.
                            if (romWSReference != null)
                            {
                                romWSReference.Dispose();
                                romWSReference = null;
                            }

                            romWSReference = new WSSDataComponent(webWhereFolderExists.GetContextWebPath(), spClientGateway, webWhereFolderExists.GetWebVersion());
                            smtpPathFromWS = romWSReference.GetDropOffLibraryUrl(webWhereFolderExists.GetContextWebPath());

                            // The folder is marked as the drop-off location when its document URL
                            // equals the web's drop-off library URL, ignoring case.
                            if (readResult.GetDocumentUrl().Equals(smtpPathFromWS, StringComparison.InvariantCultureIgnoreCase))
                            {
                                readResult.SetIsDestDropOffLocation(true);
                            }
                            else
                            {
                                readResult.SetIsDestDropOffLocation(false);
                            }
                        }
                        catch (Exception ex)
                        {
                            // On failure romWSReference is set to null, so IsRomWSAccessible then
                            // reports false, and the folder read result is still returned.
                            romWSReference = null;
                            PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.sysTraceLevelSuccessFailure, TaskRunnerConstants.ReadServerFolderDetectSharePointVersion, serverPath, webWhereFolderExists.GetContextWebPath(), ex.Message);
                        }
                    }

                    // The lookup's date and time formats are joined with a separator into one
                    // format for the folder's date values.
                    readResult.SetDateTimeFormat(m_taskSettings.Lookup.DateFormat + StringConstants.DateTimeFormatSeparator + m_taskSettings.Lookup.TimeFormat);

                    readResult.SetUserIdQueryType(UserIDQueryType.LoginName);
                     
                }
                else
                {
                    readResult = null;
                }

                return readResult;
            }
            catch (RemoteRequestException ex)
            {
                // Request errors take lastError from the inner SOAP detail text, or from the inner
                // message when the detail is empty or the inner error is not SOAP. Nothing is
                // logged, and without an inner exception lastError is unchanged. All failures
                // return null.
                if (ex.InnerException != null)
                {
                    if (ex.InnerException.GetType().Equals(typeof(System.Web.Services.Protocols.SoapException)))
                    {
                        System.Web.Services.Protocols.SoapException innerSoapEx = ex.InnerException as System.Web.Services.Protocols.SoapException;
                        this.lastError = innerSoapEx.Detail.InnerText;

                        if (string.IsNullOrEmpty(this.lastError))
                        {
                            this.lastError = ex.InnerException.Message;
                        }
                    }
                    else
                    {
                        this.lastError = ex.InnerException.Message;
                    }
                }
            }
            catch (System.Web.Services.Protocols.SoapException soapEx)
            {
                this.lastError = soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message;
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelFailure, TaskRunnerConstants.ReadServerFolderException, serverPath, lastError, soapEx.Message);
            }
            catch (Exception ex)
            {
                this.lastError = ex.Message;
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelFailure, TaskRunnerConstants.ReadServerFolderException, serverPath, ex.Message);
            }
            finally
            {
                // Runs on success and on failure. It disposes the web unless the web was kept as
                // sourceWS or exportWS.
                if (webWhereFolderExists != null && !object.ReferenceEquals(webWhereFolderExists, sourceWS) && !object.ReferenceEquals(webWhereFolderExists, exportWS))
                {
                    webWhereFolderExists.Dispose();
                    webWhereFolderExists = null;
                }
            }

            return null;
        }


        /// <summary>
        /// Returns the object at the path with its type in retType, or null after an error with
        /// lastError set and the failure logged. retType is reset to Unknown before each read.
        /// </summary>
        object ReadServerPath(string serverOrClientFolderPath, RemoteClientGateway spClientGateway, ref RemoteObjectType retType)
        {
            
            object readResult = null;

            try
            {
                retType = RemoteObjectType.Unknown ; 
                readResult = spClientGateway.UrlHandler().ReadMethod(serverOrClientFolderPath, ref retType);
            }
            catch (System.Web.Services.Protocols.SoapException soapEx)
            {
                this.lastError = soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message;
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelFailure, TaskRunnerConstants.ReadServerPathException, serverOrClientFolderPath, lastError, soapEx.Message);
            }
            catch (Exception ex)
            {
                this.lastError = ex.Message;
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelFailure, TaskRunnerConstants.ReadServerPathException, serverOrClientFolderPath, ex.Message);
            }



            return readResult;
        }


        /// <summary>
        /// Does nothing unless both connections exist. Replaces any earlier method definition,
        /// built from the lookup columns loaded so far. The source columns are indexed by internal
        /// name. EvaluateMetadataUpdateRequired and FixLocalCaching then run against the new
        /// definition.
        /// </summary>
        private void InitializeMethodDefinition()
        {
            if (sourceConnection != null && destinationConnection != null)
            {
                if (methodDefinition != null)
                {
                    methodDefinition.Dispose();
                    methodDefinition = null;
                }

                methodDefinition = new MethodDefinition(sourceConnection, destinationConnection, m_taskSettings, m_lookupDataColumns);

                if ((m_taskSettings.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.None) || (methodDefinition.SourceLibraryMetadataColumns.Count > 0))
                {
                    if (sourceColumnsByInternalName != null)
                    {
                        sourceColumnsByInternalName.Clear();
                        sourceColumnsByInternalName = null;
                    }

                    // Hashtable.Add throws on a duplicate internal name. The error is logged and
                    // the table keeps only the columns added before it.
                    try
                    {
                        sourceColumnsByInternalName = new Hashtable();

                        foreach (LibraryMetadataColumn column in methodDefinition.SourceLibraryMetadataColumns.Values)
                        {
                            sourceColumnsByInternalName.Add(column.InternalName, column);
                        }
                    }
                    catch (Exception ex)
                    {
                        PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelDebug, TaskRunnerConstants.MethodDefinitionColumnsException, TaskRunnerConstants.SourceLibraryColumnsName, ex.Message);
                    }
                }

                EvaluateMetadataUpdateRequired();
                FixLocalCaching();
            }
        }

        private bool CanProceed
        {
            get
            {
                // Used before each export step. Any one of license limit reached, stop requested
                // or cancellation blocks further work.
                return LicenseChecker.IsWithinLicenseLimit() && CanContinueExport && !IsTaskCancelled;
            }
        }

        /// <summary>
        /// Rounds to whole kilobytes, with anything from 1 to 1024 bytes counting as 1. Examples: 0
        /// or less gives 0, 500 gives 1, 1024 gives 1, 1536 gives Math.Round(1.5) = 2, and 2560
        /// gives Math.Round(2.5) = 2 because .NET rounds halves to even.
        /// </summary>
        private double ConvertBytesToKiloBytes(double sizeInBytes)
        {
            if (sizeInBytes <= 0d)
            {
                return 0d;
            }

            if (sizeInBytes > 1024d)
            {
                return Math.Round(sizeInBytes / 1024d);
            }

            return 1d;
        }

        private void EvaluateMetadataUpdateRequired()
        {
            isMetadataUpdateRequired = false;
            // The server check always runs first, so its result is stored even when another
            // condition already decides the outcome.
            areSitesOnDifferentServers = CheckSitesOnDifferentServers();

            // A metadata update is needed when any of these holds. It reads m_lookupData, so the
            // result depends on whether a lookup table was loaded before the call.
            isMetadataUpdateRequired = m_taskSettings.Metadata.DoNotAllowMetadataPromotion
                || (m_taskSettings.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.ExportAllUserDefined)
                || m_taskSettings.Metadata.OverrideSharePointColumns
                || (m_taskSettings.Metadata.FileContentTypeOption != FileContentTypeOptions.None)
                || (m_lookupData != null)
                || areSitesOnDifferentServers;
        }

        /// <summary>
        /// Compares the server identifiers of the two context webs, ignoring case. Any exception
        /// leaves the result false. If a connection is null, its identifier keeps the value from
        /// any earlier call.
        /// </summary>
        private bool CheckSitesOnDifferentServers()
        {
            areSitesOnDifferentServers = false;

            try
            {
                if (sourceConnection != null)
                {
                    sourceServerId = SiteIdentity.GetServerIdentifier(sourceConnection.UrlHandler().GetContextWebPath(), sourceRequestHandler);
                }

                if (destinationConnection != null)
                {
                    destinationServerId = SiteIdentity.GetServerIdentifier(destinationConnection.UrlHandler().GetContextWebPath(), destinationRequestHandler);
                }

                areSitesOnDifferentServers = !string.Equals(sourceServerId, destinationServerId, StringComparison.InvariantCultureIgnoreCase);
            }
            catch (Exception ex)
            {
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelDebug, TaskRunnerConstants.ServerIdentifierException, ex.Message);
            }

            return areSitesOnDifferentServers;
        }


        void FixLocalCaching()
        {
            try
            {
                if (methodDefinition != null)
                {
                    // For each local caching field, it reports progress, then dumps its items and
                    // folders into the task history folder. A failing field is logged and the loop
                    // goes on with the next one.
                    foreach (CachingNode cachingField in methodDefinition.LocalCachingFields)
                    {
                        try
                        {
                            this.FinishMessage = TaskRunnerConstants.FixLocalCachingLookingForDocumentNode;
                            this.FinishMessageDetail = cachingField.GetPropertyInternalName();
                            this.FinishMessageLocation = TaskHistoryPathInTempFolder;

                            this.SetFinishPercent();

                            cachingField.DumpItemsAndFolders(TaskHistoryPathInTempFolder);
                        }
                        catch (Exception ex)
                        {
                            PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelDebug, TaskRunnerConstants.FixLocalCachingException, cachingField.BuildNodeIdentifier(), destinationConnection.GetDocumentUrl(), ex.Message);
                        }

                    }
                }
            }
            catch (Exception ex)
            {
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelDebug, TaskRunnerConstants.FixLocalCachingException, ex.Message);
            }
        }




        private bool IsOfficeDocument
        {
            get
            {
                return true;
            }
        }

        string GetServerRelativeFolderPath(string folderURL, string path)
        {
            string url = folderURL;

            // A separator is added only when folderURL is non-empty and doesn't already end with
            // one. For example, folder "Docs" and path "a.txt" give "Docs", separator, "a.txt",
            // and an empty folderURL gives just the path.
            if (url != string.Empty && ( !url.EndsWith(StringConstants.fwdSlash) ) )
            {
                url += StringConstants.stbSlash;
            }

            url += path;

            return url;

        }

        string getServerRelUrl(string clientUrl)
        {
            string serverUrl = string.Empty;

            string urlForProcessing = clientUrl;
            char[] slashes = { '/', '\\' };

            // Trailing separators are removed before decoding. For example, "Shared%20Docs/" gives
            // "Shared Docs".
            urlForProcessing = urlForProcessing.TrimEnd(slashes);

            try
            {
                serverUrl = System.Uri.UnescapeDataString(urlForProcessing);
            }
            catch (Exception ex)
            {
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelDebug, TaskRunnerConstants.TaskFlowUnableToFixUrlEncodedFolderName, urlForProcessing, ex.Message);
                try
                {
                    // Fallback decode when unescaping fails. Only this path also turns backslashes
                    // into forward slashes. If it fails too, the result is empty.
                    serverUrl = HttpUtility.UrlDecode(urlForProcessing);
                    serverUrl = serverUrl.Replace('\\', '/');
                }
                catch (Exception)
                {
                    serverUrl = string.Empty;
                }
            }


            return serverUrl;
        }

        string GetWindowsIdentity(ICredentials userName)
        {
            // Defaults to the process's own domain and user. A credential with both domain and
            // user name gives domain, separator, user. A user name alone is used as it is.
            string spUserName = Environment.UserDomainName + StringConstants.bslsh + Environment.UserName;

            try
            {
                if (userName != null)
                {
                    // The cast throws for ICredentials that are not NetworkCredential. That is
                    // caught, and the process identity is returned.
                    System.Net.NetworkCredential cred = (System.Net.NetworkCredential)userName;

                    if (!string.IsNullOrEmpty(cred.Domain) && !string.IsNullOrEmpty(cred.UserName))
                        spUserName = cred.Domain + StringConstants.bslsh + cred.UserName;
                    else if (!string.IsNullOrEmpty(cred.UserName))
                        spUserName = cred.UserName;
                }
            }
            catch (Exception ex)
            {
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.LogTraceLevelDebug, TaskRunnerConstants.TaskFlowWindowsIDErrorMessage, ex.Message);
            }

            return spUserName;
        }


        private void InitializeImportedItemsTable()
        {
            try
            {
                importedItemsTable = new DataTable();
                importedItemsTable.Columns.Add(new DataColumn(TaskRunnerConstants.ImportedItemsPathColumn, typeof(string)));
                importedItemsTable.Columns.Add(new DataColumn(TaskRunnerConstants.ImportedItemsDateColumn, typeof(string)));
                importedItemsTable.Columns.Add(new DataColumn(TaskRunnerConstants.ImportedItemsHistoryColumn, typeof(string)));

                // The path column is the primary key, so Rows.Find in AddImportedItems can locate
                // a path, and a duplicate path can't be added as a second row.
                importedItemsTable.PrimaryKey = new DataColumn[] { importedItemsTable.Columns[TaskRunnerConstants.ImportedItemsPathColumn] };
            }
            catch (Exception ex)
            {
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.sysTraceLevelSuccessFailure, TaskRunnerConstants.ImportedItemsTableException, ex.Message);
            }
        }

        /// <summary>
        /// Inserts a row for a new destination path, or updates the date and history of the
        /// existing one, storing the date in UTC with a fixed format. Changes are accepted at once.
        /// Does nothing when the table was never created.
        /// </summary>
        public void AddImportedItems(string importDestinationPath, DateTime importDate, string taskHistoryPath)
        {
            DataRow existingRow = null;

            try
            {
                if (importedItemsTable != null)
                {
                    // Lookup by primary key. This is what makes the call an insert-or-update
                    // instead of a plain append.
                    existingRow = importedItemsTable.Rows.Find(new object[] { importDestinationPath });

                    if (existingRow == null)
                    {
                        importedItemRow = importedItemsTable.NewRow();
                        importedItemRow[TaskRunnerConstants.ImportedItemsPathColumn] = importDestinationPath;
                        importedItemRow[TaskRunnerConstants.ImportedItemsDateColumn] = importDate.ToUniversalTime().ToString(TaskRunnerConstants.ImportedItemDateFormat);
                        importedItemRow[TaskRunnerConstants.ImportedItemsHistoryColumn] = taskHistoryPath;
                        importedItemsTable.Rows.Add(importedItemRow);
                        importedItemsTable.AcceptChanges();
                    }
                    else
                    {
                        importedItemRow = existingRow;
                        importedItemRow[TaskRunnerConstants.ImportedItemsDateColumn] = importDate.ToUniversalTime().ToString(TaskRunnerConstants.ImportedItemDateFormat);
                        importedItemRow[TaskRunnerConstants.ImportedItemsHistoryColumn] = taskHistoryPath;
                        importedItemsTable.AcceptChanges();
                    }
                }
            }
            catch (Exception ex)
            {
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.sysTraceLevelSuccessFailure, TaskRunnerConstants.AddImportedItemsException, ex.Message);
            }
        }

        private bool LoadImportedItems(string importedItemsFile)
        {
            string fileName;
            OleDbDataAdapter adapter = null;

            // Returns false only when the file is missing. Skipped names and failed loads still
            // return true.
            if (!System.IO.File.Exists(importedItemsFile))
            {
                return false;
            }

            string extendedProperties = TaskRunnerConstants.ImportedItemsExtendedProperties;
            // The data source is the importedItemsFolder field, not the directory in
            // importedItemsFile. The file name after the last separator serves as the table name.
            string connectionString = TaskRunnerConstants.ImportedItemsConnectionPrefix + importedItemsFolder + TaskRunnerConstants.ImportedItemsConnectionSeparator + extendedProperties;

            fileName = importedItemsFile.Substring(importedItemsFile.LastIndexOf(StringConstants.bslsh) + 1);

            try
            {
                // Names containing any InvalidTableNameChars character are skipped without
                // logging, leaving the table as it was.
                if (fileName.IndexOfAny(InvalidTableNameChars) < 0)
                {
                    adapter = new OleDbDataAdapter(string.Format(TaskRunnerConstants.ImportedItemsSelectQuery, fileName), connectionString);
                    // Fill merges into the existing table. Because of the primary key, rows whose
                    // path already exists are updated in place instead of added again.
                    adapter.Fill(importedItemsTable);
                    importedItemsTable.AcceptChanges();
                }
            }
            catch (Exception ex)
            {
                PluginManager.GetInstance().WriteToLog(TaskRunnerConstants.sysTraceLevelSuccessFailure, TaskRunnerConstants.LoadImportedItemsException, ex.Message);
            }
            finally
            {
                if (adapter != null)
                {
                    adapter.Dispose();
                    adapter = null;
                }
            }

            return true;
        }
        #endregion
    }
}
