/*
 * Prepares and runs one export task, and lets a caller cancel it. RunTask copies the task file and
 * its mapping files into the folder named by Header. It then resolves the run-as account and loads
 * the job's settings into instance fields. Next it calls LoadDriveMappings and RunMigrationJob,
 * turns _exportResult into a RunTaskResult and may finish with ExecuteMove. The shared ImportJob
 * in ing is built first, and every later step reads it, so its construction must come before them.
 * Each step catches and logs its own exceptions, so a failed step does not stop the steps after
 * it.
 */
using System;
using System.IO;
using System.Linq;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Parser.Web;
using Pelvera.DocKIT;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.DocKIT.Controls;
using System.Net;
using Contracts;
using Export.Data;

namespace App.Importing
{
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        #region Task Execution
 
        public Pelvera.DocKIT.RunTaskResult RunTask(string taskName, bool isScheduledRun)
        {
            // Address is set first because both ImportJob constructors below take it as their
            // first argument.
            Address = taskName;
            // Starts as Failed and stays Failed if an exception escapes before the result mapping,
            // or if _exportResult matches none of the values checked at the end.
            RunTaskResult returnResult = RunTaskResult.Failed;
            
            // Assigned only inside the credential block below, so it is read nowhere outside that
            // block.
            NetworkCredential runasAccount;

            
            try
            {
                TaskRunnerEventSource.EventHandled(true);

                // This delimiter entry and the one after the cache clear both take empty strings
                // and zeros, so they bracket the clearing step in the event output.
                TaskRunnerEventSource.WriteDocKIT2ProDelimiterEntry("", 0, "", "", "", "", "", 0);

                try 
                {
                    // A failure to clear the cache is logged with the task name, and the run goes
                    // on with the cache as it is.
                    TaskPreparation.PreRunChecks.ClearCache();
                }
                catch (Exception ex1) 
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.Couldnt__0__xsl_Cache, taskName, ex1.Message);
                }

                TaskRunnerEventSource.WriteDocKIT2ProDelimiterEntry("", 0, "", "", "", "", "", 0);
 
                try
                {
                    // Header is the staging folder that receives the task and mapping files. It is
                    // created here when missing, so the copies below have a destination.
                    if (!Directory.Exists(Header))
                    {
                        Directory.CreateDirectory(Header);
                    }

                    // The ingest-from-file path builds the job with a password only when the
                    // trimmed password is non-empty, so a password of spaces alone counts as none.
                    if (IngestFromFile)
                    {
                        if (IngestFilePassword.Trim() != string.Empty)
                        {
                            ing = new ImportJob(Address, Method, IngestFilePassword);
                        }
                        else
                        {
                            ing = new ImportJob(Address, Method);
                        }

                        // Method is rewritten to a UNC-style path. If it already starts with \\,
                        // it becomes the live mappings path unchanged. Otherwise that path gets a
                        // \\ prefix, so a path "srv\share\map" becomes "\\srv\share\map". Method
                        // is compared against ImportJob.DockIT2ProLog at the end of RunTask.
                        Method = Method.StartsWith(@"\\") ? ing.GetLiveMappingsFilePath() : @"\\" + ing.GetLiveMappingsFilePath();

                        ing.IgnoreCredPropValidity = true;
                        ing.IgnoreIntegrityCheck = false;

                        

                        // File.Copy without the overwrite flag throws when the target exists. The
                        // exception then skips the remaining mapping copies in this block and is
                        // logged by the catch below.
                        File.Copy(ing.GetTaskFilePath(), Header + @"\" + ImportJob.TaskFileName);

                        
                        // The user, group and metadata mapping files are optional. Each one is
                        // copied only if its source exists. The metadata mapping is saved under
                        // MappingSettings.DefaultMappingFileName.
                        if (File.Exists(ing.GetUserMapFilePath()))
                        {
                            File.Copy(ing.GetUserMapFilePath(), Header + @"\" + "UserMapping.xml");
                        }
                        if (File.Exists(ing.GetGroupMapFilePath()))
                        {
                            File.Copy(ing.GetGroupMapFilePath(), Header + @"\" + "GroupMapping.xml");
                        }
                        if (File.Exists(ing.GetMetadataMappingFilePath()))
                        {
                            File.Copy(ing.GetMetadataMappingFilePath(), Header + @"\" + MappingSettings.DefaultMappingFileName);
                        }
                        
                    }
                    else
                    {
                        // Without file ingest, only the task file and the group map file are
                        // staged. The group map file is saved here under
                        // MappingSettings.DefaultMappingFileName rather than as GroupMapping.xml.
                        ing = new ImportJob(Address, Method);
                        File.Copy(ing.GetTaskFilePath(), Header + @"\" + ImportJob.TaskFileName);
                        if (File.Exists(ing.GetGroupMapFilePath()))
                        {
                            File.Copy(ing.GetGroupMapFilePath(), Header + @"\" + MappingSettings.DefaultMappingFileName);
                        }
                           
                    }
                }
                catch (Exception ex2)
                {
                    // Logs the failed copy with the task name, then continues with credential
                    // resolution.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.Couldnt__0__Copy__1__task_and_mapping_files, taskName, ex2.Message);
                }

                try
                {
                    // The encrypted credential is decrypted only for scheduled runs whose task
                    // config asks for a run-as account. In every other case Credentials keeps
                    // whatever value it already had.
                    if (isScheduledRun && ing.Taskconfigmodel.UseRunAsAccount)
                    {
                        Credentials = CredentialDecryptor.DecryptText(ing.Taskconfigmodel.EncryptedCredential);
                        // Path is given the still-encrypted credential text, not the decrypted
                        // value.
                        Path = ing.Taskconfigmodel.EncryptedCredential;
                    }


                    // A null Credentials passes this cast unchanged and leads to the
                    // RunAsAccountNotSpecified log entry below.
                    runasAccount = (NetworkCredential)Credentials;

                    // The identity of the current process is logged first, so the log shows who
                    // actually runs the task next to the configured account.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.RunningScheduledTask, Environment.UserDomainName + @"\" + Environment.UserName);

                    if (runasAccount != null)
                    {
                        if (string.IsNullOrEmpty(runasAccount.Domain) && string.IsNullOrEmpty(runasAccount.UserName))
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.ExportTaskToRanslyin, Environment.UserDomainName + @"\" + Environment.UserName);
                        }
                        else if (string.IsNullOrEmpty(runasAccount.Domain))
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.ExportTaskToRanslyin, runasAccount.UserName);
                        }
                        else
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.ExportTaskToRanslyin, runasAccount.Domain + @"\" + runasAccount.UserName);
                        }
                    }
                    else
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.RunAsAccountNotSpecified);
                    }
                }
                catch(Exception ex3)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.Exception__0__Task___1, taskName, ex3.Message);
                }
                
              
              
                
                try
                {
                    // The column mapping template is staged only when the job uses a mapping
                    // template and a template name is set. The whole template folder under the
                    // application data mapping resources is copied into Header\<template name>.
                    if (ing.ColumsConfig.ColumnMappingOptions == Pelvera.Dockit.Importing.Model.ColumnMappingOptions.UseMappingTemplate)
                    {
                        if (!string.IsNullOrEmpty(ing.ColumsConfig.MappingTemplateName))
                        {
                            string mappingFolderPath = System.IO.Path.Combine(AppPaths.GetApplicationDataFolderPath() + "\\" + Resources.MappingResources, ing.ColumsConfig.MappingTemplateName);

                            if (Directory.Exists(mappingFolderPath))
                            {                                 
                                string destMappingFolder = System.IO.Path.Combine(Header, ing.ColumsConfig.MappingTemplateName);
                                // CreateDirectory does nothing if the folder exists, so a rerun
                                // into the same Header does not fail here.
                                Directory.CreateDirectory(System.IO.Path.Combine(Header, ing.ColumsConfig.MappingTemplateName));
                                foreach (string subfiles in Directory.GetFiles(mappingFolderPath))
                                {
                                    FileInfo fileInfo = new FileInfo(subfiles);
                                    // Unlike the other copies in this method, this one overwrites,
                                    // so template files already staged from an earlier run are
                                    // replaced.
                                    File.Copy(fileInfo.FullName, destMappingFolder + "\\" + fileInfo.Name, true);
                                    fileInfo = null;
                                }
                            }
                        }
                    }
                }
                catch(Exception ex4)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.Exception__0__Task___1, taskName, ex4.Message);
                }

                // Copy permission mapping template
               try
               {
                   // Stages a single permission template file, <PermissionTemplateName> plus
                   // PermissionsMappingSettings.Extension, into Header's permission mapping
                   // folder. Nothing is copied if the resource folder or the file is missing.
                   if (!string.IsNullOrEmpty(ing.PermissionsMappingCred.PermissionTemplateName))
                   {
                       // Path.Combine with a one-element array returns that element, so this is
                       // just the application data folder joined with the resource name.
                       string mappingFolderPath = System.IO.Path.Combine(new string[] { AppPaths.GetApplicationDataFolderPath() + "\\" + Resources.PermissionsMappingResources });
                    
                        if (Directory.Exists(mappingFolderPath))
                        {
                            string destMappingFolder = System.IO.Path.Combine(Header, MappingPreview.PermissionMappingFolderName);
                            Directory.CreateDirectory(System.IO.Path.Combine(Header, MappingPreview.PermissionMappingFolderName));

                            string mappingFilePath = System.IO.Path.Combine(mappingFolderPath, ing.PermissionsMappingCred.PermissionTemplateName + PermissionsMappingSettings.Extension);

                            if (File.Exists(mappingFilePath))
                            {
                                // No overwrite flag here: an existing staged file makes this
                                // throw, and the catch below logs it.
                                File.Copy(mappingFilePath, destMappingFolder + "\\" + ing.PermissionsMappingCred.PermissionTemplateName + PermissionsMappingSettings.Extension);
                            }
                        }
                   }
               }
               catch (Exception ex4)
               {
                   ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.Exception__0__Task___1, taskName, ex4.Message);
               }

                // Copy Domain Account Mapping Samples
               try
               {
                   // Same staging pattern as the permission template, driven by DomainTemplatename
                   // and copied into the domain mapping folder under Header.
                   if (!string.IsNullOrEmpty(ing.PermissionsMappingCred.DomainTemplatename))
                   {
                       string mappingFolderPath = System.IO.Path.Combine(new string[] { AppPaths.GetApplicationDataFolderPath() + "\\" + Resources.DomainAccountMappingResources });

                        if (Directory.Exists(mappingFolderPath))
                        {
                            string destMappingFolder = System.IO.Path.Combine(Header, MappingPreview.DomianMappingFolderName);
                            Directory.CreateDirectory(System.IO.Path.Combine(Header, MappingPreview.DomianMappingFolderName));

                            string mappingFilePath = System.IO.Path.Combine(mappingFolderPath, ing.PermissionsMappingCred.DomainTemplatename + PermissionsMappingSettings.Extension);

                            if (File.Exists(mappingFilePath))
                            {
                                File.Copy(mappingFilePath, destMappingFolder + "\\" + ing.PermissionsMappingCred.DomainTemplatename + PermissionsMappingSettings.Extension);
                            }
                        }
                   }
               }
               catch (Exception ex4)
               {
                   ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.Exception__0__Task___1, taskName, ex4.Message);
               }


                // Copy User Account Mapping Samples
               try
               {
                   // Same staging pattern again, driven by UserTemplatename and copied into the
                   // user mapping folder under Header.
                   if (!string.IsNullOrEmpty(ing.PermissionsMappingCred.UserTemplatename))
                   {
                       string mappingFolderPath = System.IO.Path.Combine(new string[] { AppPaths.GetApplicationDataFolderPath() + "\\" + Resources.UserAccountMappingResources });

                        if (Directory.Exists(mappingFolderPath))
                        {
                            string destMappingFolder = System.IO.Path.Combine(Header, MappingPreview.UserMappingFolderName);
                            Directory.CreateDirectory(System.IO.Path.Combine(Header, MappingPreview.UserMappingFolderName));

                            string mappingFilePath = System.IO.Path.Combine(mappingFolderPath, ing.PermissionsMappingCred.UserTemplatename + PermissionsMappingSettings.Extension);

                            if (File.Exists(mappingFilePath))
                            {
                                File.Copy(mappingFilePath, destMappingFolder + "\\" + ing.PermissionsMappingCred.UserTemplatename + PermissionsMappingSettings.Extension);
                            }
                        }
                   }
               }
               catch (Exception ex4)
               {
                   ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.Exception__0__Task___1, taskName, ex4.Message);
               }

               
               try
               {
                   // With no job, none of the per-run settings are loaded and only an error is
                   // logged. Execution still falls through to the progress report and
                   // RunMigrationJob below, using whatever the fields held before.
                   if (ing != null)
                   {
                       try
                       {
                           // Global product settings are loaded independently of the job. A
                           // failure leaves the previous value of _productGlobalSettings in place.
                           _productGlobalSettings = ProductGlobalSettings.LoadSettingsFromFile();
                       }
                       catch (Exception exc)
                       {
                           ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, "DocKIT.l6", exc.Message);
                       }

                       try
                       {
                           _sourceQuerySettings = ing.LoadSourceQuerySettingsFromFile();
                       }
                       catch (Exception exc)
                       {
                           ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, "DocKIT.l19", exc.Message);
                       }

                       try
                       {
                           if (ing.Taskconfigmodel != null)
                           {
                               // The log level changes only when the task config exists. Otherwise
                               // _logLevel keeps its prior value.
                               _logLevel = ing.Taskconfigmodel.LogLevel;
                           }
                       }
                       catch (Exception exc)
                       {
                           ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, "DocKIT.l17", exc.Message);
                       }

                       try
                       {
                           if (ing.IngestImportSettings != null)
                           {
                               _enableErrorEmails = ing.IngestImportSettings.EnableErrorEmails;
                               _enableLogFileEmails = ing.IngestImportSettings.EnableLogFileEmails;
                               _enableRuntimeStatusEmails = ing.IngestImportSettings.EnableRuntimeStatusEmails;
                               _enableSummarizedCsvEmails = ing.IngestImportSettings.enableSummarizedCSVEmails;

                               _evaluationLimit = ing.IngestImportSettings.EvaluationLimit;
                               _evaluateSize = ing.IngestImportSettings.EvaluateSize;

                               _verbose = ing.IngestImportSettings.Verbose;

                               // The buffering option text from the settings is converted by
                               // ParseBufferingOption before it is stored.
                               _bufferingOption = ParseBufferingOption(ing.IngestImportSettings.BufferingOption);
                               _itemLimit = ing.IngestImportSettings.ItemLimit;
                               // The item limit is treated as active only when it is positive, so
                               // an ItemLimit of 0 or below leaves _hasItemLimit false.
                               _hasItemLimit = _itemLimit > 0;
                           }
                       }
                       catch (Exception exc)
                       {
                           ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, "DocKIT.l16", exc.Message);
                       }

                       if (ing.SourceFileSettings != null)
                       {
                           // URL auth type and folder traversal are set only when the live
                           // mappings path equals one of the two URL task file names. For any
                           // other source, both keep their earlier values.
                           if (ing.GetLiveMappingsFilePath() == ImportJob.UrlTaskFileName || ing.GetLiveMappingsFilePath() == ImportJob.UrlCsvFileName)
                           {
                               _urlAuthType = ing.SourceFileSettings.Urlauthtype;
                               // The first true flag in this order wins. If Processsubfolders and
                               // Processsubfileonly are both true, the result is FoldersOnly. If
                               // no flag is set, the result is FilesOnly.
                               if (ing.SourceFileSettings.Processsubfolders)
                               {
                                   _folderTraversalOption = FolderTraversalOption.FoldersOnly;
                               }
                               else if (ing.SourceFileSettings.Processsubfileonly)
                               {
                                   _folderTraversalOption = FolderTraversalOption.TopLevelFilesOnly;
                               }
                               else if (ing.SourceFileSettings.ProcessSubfileFolder)
                               {
                                   _folderTraversalOption = FolderTraversalOption.AllFilesAndFolders;
                               }
                               else if (ing.SourceFileSettings.Processonlytopfolder)
                               {
                                   _folderTraversalOption = FolderTraversalOption.None;
                               }
                               else
                               {
                                   _folderTraversalOption = FolderTraversalOption.FilesOnly;
                               }
                           }
                           _headerRowIndex = ing.SourceFileSettings.HeaderRowIndex;
                           // A header row index of 0 or less means there is no header row, while
                           // an index of 1 sets _hasHeaderRow to true.
                           _hasHeaderRow = _headerRowIndex > 0;
                       }
                       if (ing.ColumsConfig != null)
                       {
                           // Mapping settings are loaded from the template only in template mode.
                           // In other modes _mappingSettings is left unchanged, while the Base64
                           // text and direct-evaluation flag are always copied.
                           if (ing.ColumsConfig.ColumnMappingOptions == Pelvera.Dockit.Importing.Model.ColumnMappingOptions.UseMappingTemplate)
                           {
                               _mappingSettings = MappingSettings.LoadSettingsFromFile(ing.ColumsConfig.MappingTemplateName);
                           }
                           _base64ConversionText = ing.ColumsConfig.Base64ConversionText;
                           _directEvaluation = ing.ColumsConfig.DirectEvaluation;
                       }


                        try
                        {
                            if (ing.PermissionsMappingCred != null)
                            {
                                // The three permission loads pair template names with fields as
                                // coded here. PermissionTemplateName is loaded with (false, true)
                                // and feeds _domainsList. DomainTemplatename is loaded with (true,
                                // false) and feeds _usersList. UserTemplatename is loaded with
                                // (false, false) and feeds _permissionsList and _isReverseMapping.
                                PermissionsMappingSettings userMappingSettingsForRun = PermissionsMappingSettings.LoadSettingsFromFile(ing.PermissionsMappingCred.PermissionTemplateName, false, true);
                                if (userMappingSettingsForRun != null && userMappingSettingsForRun.PermissionsMapping != null)
                                {
                                    // The list is assigned only when both the loaded settings and
                                    // their PermissionsMapping are non-null. Otherwise the field
                                    // keeps its earlier value.
                                    _domainsList = userMappingSettingsForRun.PermissionsMapping.DomainsList;
                                }
                            }
                        }
                        catch (Exception ex5)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, "l20 Exception: {0}", ex5.Message);
                        }

                        try
                        {
                            if (ing.PermissionsMappingCred != null)
                            {
                                PermissionsMappingSettings domainMappingSettingsForRun = PermissionsMappingSettings.LoadSettingsFromFile(ing.PermissionsMappingCred.DomainTemplatename, true, false);
                                if (domainMappingSettingsForRun != null && domainMappingSettingsForRun.PermissionsMapping != null)
                                {
                                    _usersList = domainMappingSettingsForRun.PermissionsMapping.UsersList;
                                }
                            }
                        }
                        catch (Exception ex5)
                        {
                              ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, "l21 Exception: {0}", ex5.Message);
                        }

                        try
                        {
                            if (ing.PermissionsMappingCred != null)
                            {
                                PermissionsMappingSettings permissionMappingSettingsForRun = PermissionsMappingSettings.LoadSettingsFromFile(ing.PermissionsMappingCred.UserTemplatename, false, false);
                                if (permissionMappingSettingsForRun != null && permissionMappingSettingsForRun.PermissionsMapping != null)
                                {
                                    _permissionsList = permissionMappingSettingsForRun.PermissionsMapping.PermissionsList;
                                    _isReverseMapping = permissionMappingSettingsForRun.IsReverseMapping();
                                }

                                // Set whenever PermissionsMappingCred exists, even when the
                                // template load returned null.
                                _permissionsMappingReturnValue = ing.PermissionsMappingCred.returnValue;
                            }
                        }
                        catch (Exception ex5)
                        {
                              ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, "l22 Exception: {0}", ex5.Message);
                        }

                      

                        try
                        {
                            // When a metadata mapping file name is given, it is resolved through
                            // FileNameValidator. A null result marks the mapping as missing and
                            // stores the quoted name with an error suffix in _rMapping. Otherwise
                            // _rMapping holds the trimmed name.
                            if (!string.IsNullOrEmpty(ing.IngestImportSettings.MappingFileName.Trim()))
                            {
                                FileNameValidator mapping = new FileNameValidator();

                                _metadataMapping = mapping.GetMapping(ing.IngestImportSettings.MappingFileName);

                                if (_metadataMapping == null)
                                {
                                    // _missMapping is only ever set to true in this method, never
                                    // reset. A miss in either the metadata or the source mapping
                                    // therefore stays recorded.
                                    _missMapping = true;
                                    _rMapping = Pelvera.Windows.Application.Text.StringFormat.Quotes(ing.IngestImportSettings.MappingFileName.Trim()) + OutputStrings._metadataMappingWitErr;
                                }
                                else
                                {
                                    _rMapping = ing.IngestImportSettings.MappingFileName.Trim();
                                }
                            }
                        }
                        catch (Exception ex5)
                        {
                              ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, "l23 Exception: {0}", ex5.Message);
                        }

                        try
                        {
                            // Same resolution for the source file's mapping, with the result in
                            // _sourceMapping and the name or error text in _errDescription1.
                            if (!string.IsNullOrEmpty(ing.SourceFileSettings.MappingFileName.Trim()))
                            {
                                FileNameValidator mapping = new FileNameValidator();

                                _sourceMapping = mapping.GetMapping(ing.SourceFileSettings.MappingFileName);

                                if (_sourceMapping == null)
                                {
                                    _missMapping = true;
                                    _errDescription1 = string.Concat(Pelvera.Windows.Application.Text.StringFormat.Quotes(ing.SourceFileSettings.MappingFileName.Trim()), OutputStrings._metadataMappingWitErr);
                                }
                                else
                                {
                                    _errDescription1 = ing.SourceFileSettings.MappingFileName.Trim();
                                }
                            }
                        }
                        catch (Exception ex5)
                        {
                              ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, "l25 Exception: {0}", ex5.Message);
                        }
                    }
                    else
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.Exception__0__Task___1, taskName, OutputStrings.DockIT__2Pro_settings_found_for_the_task___0__will_stop_task_execution);
                    }
                }
                catch (Exception ex5)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.Exception__0__Task___1, taskName, ex5.Message);
                }

                // Progress starts at 0 in the calculation state before the job runs.
                ReportProgress(OutputStrings.ImportTaskPreparation, 0, UIUpdateState.Calculation);

              
                try
                {
                    // Drive mappings are loaded before the migration job starts. The job then
                    // reads the fields filled above. If either call throws, the message is logged
                    // and _exportResult keeps whatever value it had at that point.
                    LoadDriveMappings();
                    RunMigrationJob();
                }
                catch (Exception ex6)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.Exception__0__calling_Closeout_Query_and___PostExportLogger, ex6.Message);
                }
                
                // Maps the export outcome onto the task result. Complete, the two incomplete cases
                // and CompletedWithWarnings each have their own result. CouldntContinue and None
                // map to Failed, as does any unlisted value, through the initial default.
                if (_exportResult == ExportResult.Complete)
                {
                    returnResult = Pelvera.DocKIT.RunTaskResult.Complete;
                }
                else if (_exportResult == ExportResult.CouldntContinue || _exportResult == ExportResult.None)
                {
                    returnResult = Pelvera.DocKIT.RunTaskResult.Failed;
                }
                else if (_exportResult == ExportResult.InCompleteByEvalLimit)
                {
                    returnResult = Pelvera.DocKIT.RunTaskResult.CompleteByEvalLimit;
                }
                else if (_exportResult == ExportResult.InCompleteByCancellation)
                {
                    returnResult = Pelvera.DocKIT.RunTaskResult.CompleteByCancellation;
                }
                else if (_exportResult == ExportResult.CompletedWithWarnings)
                {
                    returnResult = Pelvera.DocKIT.RunTaskResult.CompletedWithWarnings;
                }

            }
            catch (Exception ex)
            {
                // An exception that no inner block caught is logged with the task name. The result
                // then stays at its default of Failed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, taskName, ex.Message);
            }

            // The final result name is logged before any move, so a later downgrade to Failed
            // appears as a separate log entry.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, returnResult.ToString());
            try
            {
                // ExecuteMove runs only when Method is not ImportJob.DockIT2ProLog and the result
                // is Complete, Failed or CompletedWithWarnings. Results stopped by the evaluation
                // limit or by cancellation skip the move.
                if (Method != ImportJob.DockIT2ProLog)
                {
                    if ((returnResult == Pelvera.DocKIT.RunTaskResult.Complete || returnResult == Pelvera.DocKIT.RunTaskResult.Failed || returnResult ==  Pelvera.DocKIT.RunTaskResult.CompletedWithWarnings))
                    {
                        MoveProcessResult result = ExecuteMove();
                        if (result == MoveProcessResult.Incomplete)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask_moving_task_log_to_workflow_destination_not_completed_successfully, OutputStrings.Updating_task_result_from__0__to_Failed,returnResult.ToString());
                            // An incomplete move turns an otherwise Complete or
                            // CompletedWithWarnings run into Failed, and the log records the old
                            // value.
                            returnResult = RunTaskResult.Failed;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception during the move is logged, and the result computed before the move
                // is returned unchanged.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.RunTask, OutputStrings.Exception__0__Could_not_move_log_files__Task_Name___1, taskName, ex.Message);
            }

            return returnResult;
        }

        /// <summary>
        /// Sets _cancelExportOperation and calls ExportCanceller.UndoChecking(false). An exception
        /// from either is logged, and the method returns false in every path.
        /// </summary>
        public bool CancelTask()
        {


            try
            {
                _cancelExportOperation = true;
                ExportCanceller.UndoChecking(false);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.DockIT_2_Pro, Resources.cancel_4, ex.Message);
            }
            return false;
        }

        #endregion
    }
}
