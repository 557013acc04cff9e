/*
 * Runs one scheduled or on-demand task from start to finish, then releases what the task used.
 * RunTask builds the job settings object AppConfig2 from the task name and logs which identity the
 * run uses. It then copies the import application, the settings file and any optional template,
 * transformation, lookup and append-text files into the temporary folder, resolves the check-in
 * and export expressions, runs the export, maps the summary result to a RunTaskResult and moves
 * the processed documents. Process is the release step: it flushes and disposes AppConfig and
 * ColumnRegistry, reverts web state on AppConfig2, folds the error and warning counts into the
 * summary result and closes the three logs. CancelTask only raises the cancellation flag and stops
 * the dispatcher timer, and all three methods share state through instance fields such as
 * AppConfig2, _objSummaryResult and the counters.
 */
#region namespace
using System;
using System.IO;
using System.Net;
using Evaluation;
using Logging;
using Resources;
using Pelvera.DocKIT;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
#endregion

namespace DocumentImport
{
    /// <summary>
    /// Provides the common functions to run the scheduling tasks and import tasks.
    /// </summary>
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    { 
        #region Abstract Methods
        /// <summary>
        /// To override the `Process` function at the base class. This function will release all the objects and
        /// update the process status based on the summary result.
        /// </summary>
        internal override void Process()
        {
            //Release the objects.
            #region Release object(s)

            if (sourceRows != null)
            {
                // Pending source rows are exported with both connection strings first, while
                // AppConfig and ColumnRegistry have not yet been disposed further down.
                ExportToFile(_strCon, _strConnection);
            }

            if (AppConfig != null)
            {
                // List updates are pushed before Dispose, and the field is then nulled, so a
                // second call to Process skips this block instead of disposing the same object
                // twice.
                PushListUpdates();
                AppConfig.Dispose();
                AppConfig = null;
            }

            //Release the column registry.
            if (ColumnRegistry != null)
            {
                // Same dispose-then-null pattern as AppConfig, so releasing the registry a second
                // time does nothing.
                ColumnRegistry.Dispose();
                ColumnRegistry = null;
            }

            // Any exception while reverting is logged and not rethrown, and release continues to
            // the summary step. This includes the exception a null AppConfig2 raises when RunTask
            // never built the job.
            try
            {
                // LibraryQuery is reverted in every case except one: the remove-file flag is set
                // and the schedule type is Now. Example: flag true with type Now skips it, while
                // flag true with any other type, or flag false with any type, reverts it.
                if (!_blnRemoveFileAfterExecutionState || !(_strProcessScheduleType == ResourceStrings.ScheduleTypeNow()))
                {
                    AppConfig2.LibraryQuery.RevertWeb();
                }
                //Release other objects
                if (_strProcessScheduleType != ResourceStrings.ScheduleTypeNow())
                {
                    // The job itself is reverted only for runs whose schedule type is not Now.
                    AppConfig2.RevertWeb();
                }
            }
            catch (Exception _objException)
            {
                //Handling general exception
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.ProcessErrorTitle(),
                                                                _objException.Message);
            }
            #endregion

            // Errors are checked before warnings, so errors win. Example: Complete with 3 errors
            // and 5 warnings becomes Incomplete, and Complete with 0 errors and 2 warnings becomes
            // CompletedWithWarnings. Any result other than Complete is left as it is.
            if (_objSummaryResult == ExportResult.Complete && _iErrorCount > 0)
            {
                _objSummaryResult = ExportResult.Incomplete;
            }
            else if (_objSummaryResult == ExportResult.Complete && _iWarningCount > 0)
            {
                _objSummaryResult = ExportResult.CompletedWithWarnings;
            }

            //Check for the process queue status.
            if (_objSummaryResult == ExportResult.Complete || _objSummaryResult == ExportResult.Incomplete ||
                   _objSummaryResult == ExportResult.CompletedWithWarnings)
            {
                // Only these three results set status 2, the completion message and an exception
                // count of -1, and write the completion log entry. Other results, such as
                // CouldntContinue or the cancellation result, leave these fields as they were.
                _iProcessStatus = 2;
                _strProcessMessage = ResourceStrings.CompleteProcessMessage();
                _iExceptionCount = -1;

                //Logging information
                WriteLogEntry(ResourceStrings.TaskCompleteMessage(), string.Empty);
            }

            #region Release logs
            // The three log closes share one handler that logs any exception and does not rethrow
            // it. If an earlier close throws, the later closes are not reached in this call.
            try
            {
                CloseAuditLog();
                
                CloseDetailLog();
                
                CloseWarningLog();
            }
            catch (Exception _objException)
            {
                //Handling general exception
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.ProcessErrorTitle(),
                                                                _objException.Message);
            }
            #endregion
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// To run the task based on the scheduled task settings.
        /// </summary>
        /// <param name="taskName">Task name</param>
        /// <param name="isScheduledRun">Flag to verify the task whether it is running through scheduled task or on demand</param>
        /// <returns>Returns the <see cref="Pelvera.DocKIT.RunTaskResult"/> based on the execution.</returns>
        public RunTaskResult RunTask(string taskName, bool isScheduledRun)
        {
            // The task name is kept in databaseName, and both branches below pass that field to
            // the ExportJob constructor.
            databaseName = taskName;

            //Initializing.
            RunTaskResult _objRunTaskResult = default(RunTaskResult);
            // The result starts as default(RunTaskResult) and keeps that value if this try throws
            // before the switch or if the summary matches no case. The outer catch only logs, so
            // the method still returns normally.
            try
            {
                // Start-up events and schedule validation have their own handler. A failure here
                // is logged with the task name, and the run goes on instead of stopping.
                try
                {
                    TaskRunnerEventSource.TaskImportRunnerStart(true);
                    TaskRunnerEventSource.TaskImportRunnerString(ResourceStrings.RunTaskStartMessage(), string.Empty, string.Empty, 0, 0);

                    //Checking whether the scheduled task settings is enabled or not.
                    Scheduling.ScheduleSettings.Validate();
                }
                //Handling exception while invoking the schedule property
                catch (Exception _objException)
                {
                    //Handling general exception
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(),
                        new object[] { ResourceStrings.TaskInitializeError(), taskName, _objException.Message });
                }

                // This message is logged after the inner try whether validation succeeded or
                // failed.
                TaskRunnerEventSource.TaskImportRunnerString(ResourceStrings.ScheduleValidationMessage(), string.Empty, string.Empty, 0, 0);

                //Check for the temporary path. If it is not exists then create the same.
                if (!Directory.Exists(_strTemporaryFolderPath))
                {
                    // The copy steps below write into this folder, so it is created first.
                    // CreateDirectory also creates any missing parent folders.
                    Directory.CreateDirectory(_strTemporaryFolderPath);
                }

                //Checking for the process queue.
                if (_blnCheckStatus)
                {
                    //Set the values.
                    if ((_strRunningTaskValues.Trim() != string.Empty))
                    {
                        // Running task values that are not blank select the three-argument
                        // constructor. A blank or whitespace-only string falls back to the
                        // two-argument one.
                        AppConfig2 = new ExportJob(databaseName, _strProcessScheduleType, _strRunningTaskValues);
                    }
                    else
                    {
                        AppConfig2 = new ExportJob(databaseName, _strProcessScheduleType);
                    }

                    // These two flags are set only on the check-status path; the other branch
                    // leaves the job's own values.
                    AppConfig2.UpdateProcessFromList = true;
                    AppConfig2.DiscardRunningProcess = false;

                    // Credentials are looked up only for a scheduled run whose job allows custom
                    // credentials. Otherwise _objCustomCredentials keeps whatever the field
                    // already holds, and that value chooses the log line below.
                    if (isScheduledRun && AppConfig2.Credentials.IsCustomCredentialsAllow)
                    {
                        //Check whether the user has any credentials.
                        _objCustomCredentials = CredentialStore.GetCredentialsInformation(AppConfig2.Credentials.CustomUserName);
                        _strCustomUserName = AppConfig2.Credentials.CustomUserName;
                    }

                    // The process account is logged first on every pass through here, and the cast
                    // result then chooses a second line.
                    NetworkCredential _objImpersonateNetworkCredential = (NetworkCredential)_objCustomCredentials;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(),
                       new object[] { ResourceStrings.CurrentUserMessage(), System.Environment.UserDomainName + ResourceStrings.PathSeparator() + System.Environment.UserName });

                    //Check for custom credentials.
                    if (_objImpersonateNetworkCredential != null)
                    {
                        // Example: an empty domain and empty user logs the process account again
                        // as the custom user, a user with no domain logs just the user, and a
                        // domain plus user logs both joined by the path separator resource.
                        if (string.IsNullOrEmpty(_objImpersonateNetworkCredential.Domain) && string.IsNullOrEmpty(_objImpersonateNetworkCredential.UserName))
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(),
                               new object[] { ResourceStrings.CustomImpersonateUserMessage(), System.Environment.UserDomainName + ResourceStrings.PathSeparator() + System.Environment.UserName });
                        }
                        else if (string.IsNullOrEmpty(_objImpersonateNetworkCredential.Domain))
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(),
                               new object[] { ResourceStrings.CustomImpersonateUserMessage(), _objImpersonateNetworkCredential.UserName });
                        }
                        else
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(),
                               new object[] { ResourceStrings.CustomImpersonateUserMessage(), _objImpersonateNetworkCredential.Domain + ResourceStrings.PathSeparator() + _objImpersonateNetworkCredential.UserName });
                        }

                    }
                    else
                    {
                        // Reached when no credential object is held, so only the task runner info
                        // is logged.
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(), ResourceStrings.TaskRunnerInfo());
                    }

                    // The application, reports, configuration and template zip files are copied
                    // without checking that they exist and without overwrite. A missing source or
                    // a file already in the temporary folder throws and sends control to the outer
                    // catch. Only the settings file is checked for existence first.
                    File.Copy(AppConfig2.GetImportApplicationFilePath(), _strTemporaryFolderPath + ResourceStrings.ApplicationFileName());
                    if (File.Exists(AppConfig2.GetSettingsFilePath()))
                    {
                        File.Copy(AppConfig2.GetSettingsFilePath(), _strTemporaryFolderPath + ResourceStrings.SettingsFileName());
                    }
                    File.Copy(AppConfig2.GetReportsFilePath(), _strTemporaryFolderPath + ResourceStrings.ReportsFileName());
                    File.Copy(AppConfig2.GetConfigurationExcelFilePath(), _strTemporaryFolderPath + ResourceStrings.ConfigurationFileName());
                    File.Copy(AppConfig2.GetDocumentGenerationTemplatesZipFilePath(), _strTemporaryFolderPath + ResourceStrings.TemplateZipFileName());
                    // databasePath points at the copied template zip in the temporary folder, not
                    // at the original, and is set only in this branch.
                    databasePath = _strTemporaryFolderPath + ResourceStrings.TemplateZipFileName();

                    //Check for mapping template. If it is used then copy the same.
                    if (AppConfig2.DateFormats.ColumnMapping ==
                        ColumnMappingOptions.UseMappingTemplate && !string.IsNullOrEmpty(
                            AppConfig2.DateFormats.MappingTemplateName))
                    {
                        // The mapping template is a folder named after MappingTemplateName under
                        // the information path. Nothing is copied if that folder does not exist.
                        string _strSourceMappingPath = System.IO.Path.Combine(FileInspector.GetInformationPath() + ResourceStrings.MappingTemplatePath(), AppConfig2.DateFormats.MappingTemplateName);
                        if (Directory.Exists(_strSourceMappingPath))
                        {
                            string _strDestinationMappingPath = System.IO.Path.Combine(_strTemporaryFolderPath, AppConfig2.DateFormats.MappingTemplateName);
                            Directory.CreateDirectory(System.IO.Path.Combine(_strTemporaryFolderPath, AppConfig2.DateFormats.MappingTemplateName));
                            // Only files directly inside the template folder are copied, not
                            // subfolders. Overwrite is true here, so a rerun into the same
                            // temporary folder replaces earlier copies.
                            foreach (string file in Directory.GetFiles(_strSourceMappingPath))
                            {
                                FileInfo _objFileInfo = new FileInfo(file);
                                // Each destination is the template folder path, the path separator
                                // resource and the file's own name.
                                File.Copy(_objFileInfo.FullName, _strDestinationMappingPath + ResourceStrings.PathSeparator() + _objFileInfo.Name, true);
                                _objFileInfo = null;
                            }
                        }
                    }

                    //Check for Custom Transformation folder path. If it is used then copy the same.
                    if (!string.IsNullOrEmpty(AppConfig2.NtfsOptions.CustomFormattingZipFileName))
                    {
                        // Path.Combine over a one-element array returns that single string, so the
                        // source folder is just the information path concatenated with the
                        // transformation path.
                        string[] pathParts = { FileInspector.GetInformationPath() + ResourceStrings.TransformationPath() };
                        string _strSourceTransformationPath = System.IO.Path.Combine(pathParts);
                        if (Directory.Exists(_strSourceTransformationPath))
                        {
                            string _strDestinationTransformationPath = System.IO.Path.Combine(_strTemporaryFolderPath, ResourceStrings.TransformationFolder());
                            Directory.CreateDirectory(System.IO.Path.Combine(_strTemporaryFolderPath, ResourceStrings.TransformationFolder()));

                            // Despite its name, this holds the file inside the source
                            // transformation folder. That file is copied into the transformation
                            // subfolder with the XML extension appended to its name, without
                            // overwrite, and a missing file is skipped with no error.
                            string _strDestinationTransformationFileName = System.IO.Path.Combine(_strSourceTransformationPath, AppConfig2.NtfsOptions.CustomFormattingZipFileName);
                            if (File.Exists(_strDestinationTransformationFileName))
                            {
                                File.Copy(_strDestinationTransformationFileName, _strDestinationTransformationPath + ResourceStrings.PathSeparator() + AppConfig2.NtfsOptions.CustomFormattingZipFileName + ResourceStrings.XmlExtension());
                            } 
                        }
                    }

                    //Check for Dependant look up validation. If it is used then copy the same.
                    if (!string.IsNullOrEmpty(AppConfig2.NtfsOptions.DependantLookupValidationFileName))
                    {
                        // Dependant lookup files follow the same pattern as the transformation
                        // file: source folder from the information path, destination subfolder
                        // created, and the file copied with the XML extension appended if it
                        // exists.
                        string[] pathParts = { FileInspector.GetInformationPath() + ResourceStrings.DependantLookupPath() };
                        
                        string _strSourceDependantLookupValidationPath = System.IO.Path.Combine(pathParts);
                        if (Directory.Exists(_strSourceDependantLookupValidationPath))
                        {
                            string _strDestinationDependantLookupValidationPath = System.IO.Path.Combine(_strTemporaryFolderPath, ResourceStrings.DependantLookupFolder());
                            Directory.CreateDirectory(System.IO.Path.Combine(_strTemporaryFolderPath, ResourceStrings.DependantLookupFolder()));

                            // This variable also names the source file, not the destination.
                            string _strDestinationDependantLookupValidationFileName = System.IO.Path.Combine(_strSourceDependantLookupValidationPath, AppConfig2.NtfsOptions.DependantLookupValidationFileName);
                            if (File.Exists(_strDestinationDependantLookupValidationFileName))
                            {
                                File.Copy(_strDestinationDependantLookupValidationFileName, _strDestinationDependantLookupValidationPath + ResourceStrings.PathSeparator() + AppConfig2.NtfsOptions.DependantLookupValidationFileName + ResourceStrings.XmlExtension());
                            }
                        }
                    } 

                    // Copy append text files if used
                    if (!string.IsNullOrEmpty(AppConfig2.NtfsOptions.AppendTextName))
                    {
                        // Append-text files follow the same rule. A missing source folder or file
                        // means nothing is copied and no error is raised.
                        string[] pathParts = { FileInspector.GetInformationPath() + ResourceStrings.AppendTextPath() };
                        
                        string _strSourceAppendTextPath = System.IO.Path.Combine(pathParts);
                        if (Directory.Exists(_strSourceAppendTextPath))
                        {
                            string _strDestinationAppendTextPath = System.IO.Path.Combine(_strTemporaryFolderPath,
                                ResourceStrings.AppendTextFolder());
                            Directory.CreateDirectory(System.IO.Path.Combine(_strTemporaryFolderPath,
                                ResourceStrings.AppendTextFolder()));

                            string _strSourceAppendTextFileName = System.IO.Path.Combine(_strSourceAppendTextPath, AppConfig2.NtfsOptions.AppendTextName);
                            if (File.Exists(_strSourceAppendTextFileName))
                            {
                                File.Copy(_strSourceAppendTextFileName, _strDestinationAppendTextPath + ResourceStrings.PathSeparator() + AppConfig2.NtfsOptions.AppendTextName + ResourceStrings.XmlExtension());
                            }
                        }
                    }

                    // The connection is initialised only on the check-status path; the other
                    // branch copies files without it.
                    TryInitializeConnection();
                    
                }
                else
                {
                    // Without the status check, the job always uses the two-argument constructor
                    // and ignores any running task values, and its list-update and discard flags
                    // are not set.
                    AppConfig2 = new ExportJob(databaseName, _strProcessScheduleType);

                    //Check whether the task is scheduled task and required custom credential.
                    if (isScheduledRun && AppConfig2.Credentials.IsCustomCredentialsAllow)
                    {
                        //Check whether the user has any credentials.
                        _objCustomCredentials = CredentialStore.GetCredentialsInformation(AppConfig2.Credentials.CustomUserName);
                        // Credential lookup and identity logging here match the check-status
                        // branch step for step.
                        _strCustomUserName = AppConfig2.Credentials.CustomUserName;
                    }

                    NetworkCredential _objImpersonateNetworkCredential = (NetworkCredential)_objCustomCredentials;
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(),
                       new object[] { ResourceStrings.CurrentUserMessage(), System.Environment.UserDomainName + ResourceStrings.PathSeparator() + System.Environment.UserName });

                    //Check for custom credentials.
                    if (_objImpersonateNetworkCredential != null)
                    {
                        if (string.IsNullOrEmpty(_objImpersonateNetworkCredential.Domain) && string.IsNullOrEmpty(_objImpersonateNetworkCredential.UserName))
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(),
                               new object[] { ResourceStrings.CustomImpersonateUserMessage(), System.Environment.UserDomainName + ResourceStrings.PathSeparator() + System.Environment.UserName });
                        }
                        else if (string.IsNullOrEmpty(_objImpersonateNetworkCredential.Domain))
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(),
                               new object[] { ResourceStrings.CustomImpersonateUserMessage(), _objImpersonateNetworkCredential.UserName });
                        }
                        else
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(),
                               new object[] { ResourceStrings.CustomImpersonateUserMessage(), _objImpersonateNetworkCredential.Domain + ResourceStrings.PathSeparator() + _objImpersonateNetworkCredential.UserName });
                        }

                    }
                    else
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(), ResourceStrings.TaskRunnerInfo());
                    }

                    // Only the application file and the optional settings file are copied on this
                    // path. Reports, configuration and template zip are not copied, and
                    // databasePath is not set.
                    File.Copy(AppConfig2.GetImportApplicationFilePath(), _strTemporaryFolderPath + ResourceStrings.ApplicationFileName());
                    if (File.Exists(AppConfig2.GetSettingsFilePath()))
                    {
                        File.Copy(AppConfig2.GetSettingsFilePath(), _strTemporaryFolderPath + ResourceStrings.SettingsFileName());
                    }
                    //Check for mapping template. If it is used then copy the same.
                    if (AppConfig2.DateFormats.ColumnMapping ==
                        ColumnMappingOptions.UseMappingTemplate && !string.IsNullOrEmpty(
                            AppConfig2.DateFormats.MappingTemplateName))
                    {
                        // Mapping template, transformation, lookup and append-text copying below
                        // repeats the check-status branch, with the same existence checks and
                        // overwrite rules.
                        string _strSourceMappingPath = System.IO.Path.Combine(FileInspector.GetInformationPath() + ResourceStrings.MappingTemplatePath(), AppConfig2.DateFormats.MappingTemplateName);
                        if (Directory.Exists(_strSourceMappingPath))
                        {
                            string _strDestinationMappingPath = System.IO.Path.Combine(_strTemporaryFolderPath, AppConfig2.DateFormats.MappingTemplateName);
                            Directory.CreateDirectory(System.IO.Path.Combine(_strTemporaryFolderPath, AppConfig2.DateFormats.MappingTemplateName));
                            // Non-recursive copy with overwrite, as in the first branch.
                            foreach (string file in Directory.GetFiles(_strSourceMappingPath))
                            {
                                FileInfo _objFileInfo = new FileInfo(file);
                                File.Copy(_objFileInfo.FullName, _strDestinationMappingPath + ResourceStrings.PathSeparator() + _objFileInfo.Name, true);
                                _objFileInfo = null;
                            }
                        }
                    }

                    //Check for Custom Transformation folder path. If it is used then copy the same.
                    if (!string.IsNullOrEmpty(AppConfig2.NtfsOptions.CustomFormattingZipFileName))
                    {
                        string[] pathParts = { FileInspector.GetInformationPath() + ResourceStrings.TransformationPath() };
                        string _strSourceTransformationPath = System.IO.Path.Combine(pathParts);
                        if (Directory.Exists(_strSourceTransformationPath))
                        {
                            string _strDestinationTransformationPath = System.IO.Path.Combine(_strTemporaryFolderPath, ResourceStrings.TransformationFolder());
                            Directory.CreateDirectory(System.IO.Path.Combine(_strTemporaryFolderPath, ResourceStrings.TransformationFolder()));

                            string _strDestinationTransformationFileName = System.IO.Path.Combine(_strSourceTransformationPath, AppConfig2.NtfsOptions.CustomFormattingZipFileName);
                            if (File.Exists(_strDestinationTransformationFileName))
                            {
                                // Copied without overwrite, so an existing copy in the destination
                                // throws into the outer catch.
                                File.Copy(_strDestinationTransformationFileName, _strDestinationTransformationPath + ResourceStrings.PathSeparator() + AppConfig2.NtfsOptions.CustomFormattingZipFileName + ResourceStrings.XmlExtension());
                            }
                        }
                    }

                    //Check for Dependant look up validation. If it is used then copy the same.
                    if (!string.IsNullOrEmpty(AppConfig2.NtfsOptions.DependantLookupValidationFileName))
                    {
                        string[] pathParts = { FileInspector.GetInformationPath() + ResourceStrings.DependantLookupPath() };
                        string _strSourceDependantLookupValidationPath = System.IO.Path.Combine(pathParts);
                        if (Directory.Exists(_strSourceDependantLookupValidationPath))
                        {
                            string _strDestinationDependantLookupValidationPath = System.IO.Path.Combine(_strTemporaryFolderPath, ResourceStrings.DependantLookupFolder());
                            Directory.CreateDirectory(System.IO.Path.Combine(_strTemporaryFolderPath, ResourceStrings.DependantLookupFolder()));

                            string _strDestinationDependantLookupValidationFileName = System.IO.Path.Combine(_strSourceDependantLookupValidationPath, AppConfig2.NtfsOptions.DependantLookupValidationFileName);
                            if (File.Exists(_strDestinationDependantLookupValidationFileName))
                            {
                                File.Copy(_strDestinationDependantLookupValidationFileName, _strDestinationDependantLookupValidationPath + ResourceStrings.PathSeparator() + AppConfig2.NtfsOptions.DependantLookupValidationFileName + ResourceStrings.XmlExtension());
                            }
                        }
                    }
                    
                    // Copy append text files if used
                    if (!string.IsNullOrEmpty(AppConfig2.NtfsOptions.AppendTextName))
                    {
                        string[] pathParts = { FileInspector.GetInformationPath() + ResourceStrings.AppendTextPath() };
                        string _strSourceAppendTextPath = System.IO.Path.Combine(pathParts);
                        if (Directory.Exists(_strSourceAppendTextPath))
                        {
                            string _strDestinationAppendTextPath = System.IO.Path.Combine(_strTemporaryFolderPath,
                                ResourceStrings.AppendTextFolder());
                            Directory.CreateDirectory(System.IO.Path.Combine(_strTemporaryFolderPath,
                                ResourceStrings.AppendTextFolder()));

                            string _strSourceAppendTextFileName = System.IO.Path.Combine(_strSourceAppendTextPath, AppConfig2.NtfsOptions.AppendTextName);
                            if (File.Exists(_strSourceAppendTextFileName))
                            {
                                // As in the other branch, the XML extension is appended to the
                                // append-text file name in the destination.
                                File.Copy(_strSourceAppendTextFileName, _strDestinationAppendTextPath + ResourceStrings.PathSeparator() + AppConfig2.NtfsOptions.AppendTextName + ResourceStrings.XmlExtension());
                            }
                        }
                    }
                }

                //Resolve the check-in and export values.
                _objValueResolver = new ValueResolver();
                // Each expression is passed to ValueResolver. A null result sends a non-blank
                // expression down the list-formatting path below.
                _objCheckInValue = _objValueResolver.Resolve(AppConfig2.CheckInSettings.Expression);
                _objExportValue = _objValueResolver.Resolve(AppConfig2.ExportFlags.Expression);
                // The Has flags are true only for positive counts. Example: a count of 0 or -1
                // gives false, and a count of 5 gives true.
                _iCheckInCount = AppConfig2.CheckInSettings.Count;
                _blnHasCheckInCount = _iCheckInCount > 0;
                _iExportCount = AppConfig2.ExportFlags.Count;
                _blnHasExportCount = _iExportCount > 0;

                // A blank or whitespace-only expression leaves _strExportValue unchanged.
                // Otherwise a null resolved value formats the trimmed text through CsvFormatter
                // and appends ListSuffix, while a resolved value keeps the trimmed text unchanged.
                if (AppConfig2.ExportFlags.Expression.Trim() != string.Empty)
                {
                    if (_objExportValue == null)
                    {
                        // _blnIsFormattedValue is shared with the check-in step below and is not
                        // cleared in this method, so one formatted expression sets it for both.
                        _blnIsFormattedValue = true;
                        _strExportValue = ListValueSplitter.CsvFormatter.Format(AppConfig2.ExportFlags.Expression.Trim()) + ResourceStrings.ListSuffix();
                    }
                    else
                    {
                        _strExportValue = AppConfig2.ExportFlags.Expression.Trim();
                    }
                }

                if (AppConfig2.CheckInSettings.Expression.Trim() != string.Empty)
                {
                    // Check-in uses the same rule as export: a null resolved value means formatted
                    // list text, otherwise the trimmed expression.
                    if (_objCheckInValue == null)
                    {
                        _blnIsFormattedValue = true;
                        _strCheckInValue = ListValueSplitter.CsvFormatter.Format(AppConfig2.CheckInSettings.Expression.Trim()) + ResourceStrings.ListSuffix();
                    }
                    else
                    {
                        _strCheckInValue = AppConfig2.CheckInSettings.Expression.Trim();
                    }
                }

                TaskRunnerEventSource.TaskImportRunnerString(ResourceStrings.ExportStartMessage(), string.Empty, string.Empty, 0, 0);

                //Executing the user operation.
                LoadDriveMap();
                // The drive map is loaded before the export runs, and the switch below reads
                // whatever _objSummaryResult these calls leave.
                ExportLibraryFiles();

                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(), _objSummaryResult.ToString());

                // Complete maps to Success, Incomplete and CouldntContinue to Failed, the
                // evaluation limit to LicenseError, cancellation to Aborted, and
                // CompletedWithWarnings to SuccessWithMessage. Any other value keeps the default
                // result.
                switch (_objSummaryResult)
                {
                    case ExportResult.Complete:
                        _objRunTaskResult = RunTaskResult.Success;
                        break;
                    case ExportResult.Incomplete:
                        _objRunTaskResult = RunTaskResult.Failed;
                        break;
                    case ExportResult.CouldntContinue:
                        _objRunTaskResult = RunTaskResult.Failed;
                        break;
                    case ExportResult.InCompleteByEvalLimit:
                        _objRunTaskResult = RunTaskResult.LicenseError;
                        break;
                    case ExportResult.InCompleteByCancellation:
                        _objRunTaskResult = RunTaskResult.Aborted;
                        break;
                    case ExportResult.CompletedWithWarnings:
                        _objRunTaskResult = RunTaskResult.SuccessWithMessage;
                        break;
                    default:
                        break;
                }
                // These completion steps run only when nothing above threw. An exception skips all
                // of them, CloseConnection included.
                _blnStartManualTasks = true;
                _iProgressBarPosition = 100;
                RecordElapsedTime();
                CloseConnection();
            }
            //Handling the general exception.
            catch (Exception _objException)
            {
                // The exception is logged with the task name and not rethrown. The returned result
                // is whatever was assigned before the throw.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(),
                    new object[] { taskName, _objException.Message });
            }

            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.RunTaskErrorTitle(), _objRunTaskResult.ToString());

            //Moving the processed documents.
            try
            {
                // Documents are moved only for Success, Failed and SuccessWithMessage. Aborted,
                // LicenseError and the default result skip the move.
                if (_objRunTaskResult == RunTaskResult.Success || _objRunTaskResult == RunTaskResult.Failed || _objRunTaskResult == RunTaskResult.SuccessWithMessage)
                {
                    MoveProcessResult _objMoveProcessResult = MoveDocumentInSharePointServer();
                    // An incomplete move changes any of these three results to Failed, after
                    // logging the result it replaces.
                    if (_objMoveProcessResult == MoveProcessResult.Incomplete)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.MoveDocumentErrorTitle(),
                            new object[] { ResourceStrings.MoveDocumentError(), _objRunTaskResult.ToString() });
                        _objRunTaskResult = RunTaskResult.Failed;
                    }
                }
            }
            //Handling the general exception.
            catch (Exception _objException)
            {
                // An exception during the move is logged with the task name and the current
                // result, and that result is returned unchanged.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.MoveDocumentErrorTitle(),
                    new object[] { taskName, _objRunTaskResult.ToString(), _objException.Message });
            }

            return _objRunTaskResult;
        }
        #endregion

        #region Methods
        /// <summary>
        /// To cancel the task.
        /// </summary>
        /// <returns>
        /// Returns the task cancelled status.
        /// </returns>
        public bool CancelTask()
        {
            try
            {
                // The flag is set before the timer call, so cancellation is recorded even if
                // stopping the timer throws. That exception is logged, not rethrown.
                _blnTaskCancelled = true;
                _objDispatcherTimer.IsRunning(false);
            }
            //Handling the general exception
            catch (Exception _objException)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ErrorTitle(), ResourceStrings.CancelTaskErrorTitle(), _objException.Message);
            }

            // False is returned on every path, whether or not the flag and timer steps succeeded.
            return false;
        }
        #endregion
    }
}
