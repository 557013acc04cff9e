/*
 * Pulls CSV rows into the Reporter table through OLE DB and writes those rows back out as a UTF-16
 * text file for taxonomy and protection task types. It checks names and path lengths against one
 * of two rule sets, chosen by an online flag, and drives a validation run. ValidateTaskSettings
 * copies the job's settings into shared fields, calls RunImport and maps its Result onto a
 * RunTaskResult. BuildSchema creates a four-table result data set. While IsTaskValidationRun is
 * true, UpdateTaskActivity and UpdateTaskLibraryActivity fill that data set and SaveXml writes it
 * to disk. When that flag is true, BuildSchema has to run first, because CommitChanges reaches the
 * tables without null checks.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Text;
using System.Xml;

using App.Models;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Returns false only when sourceValue is not an existing file. Otherwise it attempts the
        /// load and returns true. Any load exception is logged rather than surfaced, so a true
        /// result does not prove that Reporter received rows. Fill adds rows to Reporter without
        /// clearing it first, so repeated calls accumulate rows.
        /// </summary>
        private bool LoadSourceFile(string sourceValue)
        {
            string file;
            OleDbDataAdapter oleDbAdapter = null;
            if (!File.Exists(sourceValue))
            {
                return false;
            }

            // The data source directory of the OLE DB text connection is OutputDirectory. Only the
            // file name part of sourceValue goes into the select query, so the query reads that
            // name inside OutputDirectory rather than in sourceValue's own folder.
            string extendedProperties = Resources.Messages.CsvExtendedProperties();

            string connectionString = Resources.Messages.CsvConnection() + OutputDirectory + Resources.Messages.CsvConnectionProperties() + extendedProperties;

            // Keeps the text after the last occurrence of the Backslash() string. When there is
            // none, LastIndexOf gives -1, the start index becomes 0 and the whole value is kept;
            // for example, 'in.csv' stays 'in.csv'.
            file = sourceValue.Substring(sourceValue.LastIndexOf(Resources.Messages.Backslash()) + 1);
            try
            {
                oleDbAdapter = new OleDbDataAdapter(string.Format(Resources.Messages.CsvSelectQuery(), file), connectionString);
                oleDbAdapter.Fill(Reporter);
                // AcceptChanges marks the loaded rows Unchanged, so any later change tracking on
                // Reporter starts from this load.
                Reporter.AcceptChanges();

            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccuredInLoadFilesIncurrentPath(), ex.Message);
            }
            finally
            {
                // Disposing in finally releases the adapter whether or not Fill threw.
                if (oleDbAdapter != null)
                {
                    oleDbAdapter.Dispose();
                    oleDbAdapter = null;
                }
            }

            return true;
        }

        /// <summary>
        /// Only the DocTaxonomyFile and DocApplyTaxonomyFile task types and both DocProtectionFile
        /// types produce output. For those types it writes a header line plus one line per Reporter
        /// row to installedLocation, replacing any existing file. Any exception, including a column
        /// missing from Reporter, is logged under the CopyFileMethod message and the method returns
        /// normally.
        /// </summary>
        private void ExportRowsToFile(string destinationLibrary, string installedLocation)
        {
            ExportContracts.ExportWriter exportWriter = null;

            try
            {
                if (TaskType != Resources.Messages.DKS_TaskSource_DocTaxonomyFile() && TaskType != Resources.Messages.DKS_TaskSource_DocApplyTaxonomyFile() && TaskType != Resources.Messages.DKS_TaskSource_DocProtectionFile() && TaskType != Resources.Messages.DKS_SPOTaskSource_DocProtectionFile())
                {
                    return;
                }


                // Only destinationLibrary is created here. The folder of installedLocation must
                // already exist, or the FileStream constructor throws into the catch below.
                if (!Directory.Exists(destinationLibrary))
                {
                    Directory.CreateDirectory(destinationLibrary);
                }

                exportWriter = new ExportContracts.ExportWriter();
                string guidString = exportWriter.CreateGuidString();
                // When CreateGuidString returns an empty string, the TempGuidName text is used
                // instead, so the lines carry that text in the slots between columns.
                if (guidString == string.Empty)
                {
                    guidString = Resources.Messages.TempGuidName();
                }

                using (FileStream fs = new FileStream(installedLocation, FileMode.Create))
                {
                    // Encoding.Unicode writes UTF-16 little-endian with a byte-order mark, so
                    // anything reading this file must expect UTF-16.
                    using (StreamWriter sw = new StreamWriter(fs, System.Text.Encoding.Unicode))
                    {
                        // The header passes the four column names through the same format as the
                        // data rows. guidString sits between each neighbouring pair of values,
                        // giving seven format arguments in all.
                        sw.WriteLine(string.Format(Resources.Messages.FmtStrCSVRow(), Resources.Messages.DatasetAttributeFileName(), guidString, Resources.Messages.DatasetAttributeTaxonomyText(), guidString, Resources.Messages.DatasetAttributeTaxonomyGUIDS(), guidString, Resources.Messages.DatasetAttributeTaxonomyGUID()));

                        foreach (DataRow node in Reporter.Rows)
                        {
                            // Each column is read by name and turned into text with ToString, so a
                            // DBNull cell becomes an empty string. A column absent from Reporter
                            // throws and ends the file early; disposing the writer still flushes
                            // the lines already written, so a partial file remains.
                            sw.WriteLine(string.Format(Resources.Messages.FmtStrCSVRow(), node[Resources.Messages.DatasetAttributeFileName()].ToString(), guidString, node[Resources.Messages.DatasetAttributeTaxonomyText()].ToString(), guidString, node[Resources.Messages.DatasetAttributeTaxonomyGUIDS()].ToString(), guidString, node[Resources.Messages.DatasetAttributeTaxonomyGUID()].ToString()));
                        }

                        sw.Flush();
                        sw.Close();
                    }
                    fs.Close();
                }
            }
            catch (Exception ex)
            {
                string errorMethodName = Resources.Messages.CopyFileMethod();
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), errorMethodName, ex.Message);
            }


        }

        private bool IsEnabled()
        {
            return true;
        }

        /// <summary>
        /// Checks only the last segment after '/', minus its extension, against one of two rule
        /// sets. The online set rejects a name that ends with ReservedNameMarker or that contains
        /// any invalidOnlineCharacters. The other set also rejects names starting with
        /// ReservedNameMarker or ReservedNamePrefix, and its character list adds '&amp;', '{', '}'
        /// and '~'. For example, 'Shared/Q1#plan.docx' reduces to 'Q1#plan' and fails both sets on
        /// '#'.
        /// </summary>
        private bool IsValidFileName(string path, bool isOnline)
        {
            string name = path;
            char[] invalidCharacters = new char[] { '"', '#', '%', '&', '*', ':', '<', '>', '?', '/', '{', '|', '}', '~', '\\' };
            char[] invalidOnlineCharacters = new char[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|', '#', '%' };

            // A trailing '/' leaves name as the whole path, and '/' is in both character lists.
            // 'Docs/' therefore returns false, unless a dot before the slash cuts it off together
            // with the extension: 'v1.0/' reduces to 'v1' and is judged on that.
            int slashIndex = path.LastIndexOf('/');
            if (slashIndex != -1 && slashIndex + 1 != path.Length)
            {
                name = path.Substring(slashIndex + 1);
            }

            // Only the text from the last dot onward is dropped, so 'report.final.txt' is judged
            // as 'report.final'. A name that is only an extension, such as '.txt', becomes an
            // empty string.
            int dotIndex = name.LastIndexOf('.');
            if (dotIndex != -1)
            {
                name = name.Substring(0, dotIndex);
            }

            if (isOnline)
            {
                if (name.EndsWith(Resources.Messages.ReservedNameMarker()))
                {
                    return false;
                }
                if (name.IndexOfAny(invalidOnlineCharacters) != -1)
                {
                    return false;
                }
                return true;
            }

            if (name.StartsWith(Resources.Messages.ReservedNameMarker()) || name.StartsWith(Resources.Messages.ReservedNamePrefix()))
            {
                return false;
            }
            if (name.EndsWith(Resources.Messages.ReservedNameMarker()))
            {
                return false;
            }
            if (name.IndexOfAny(invalidCharacters) != -1)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Performs the same last-segment check as IsValidFileName, with three differences. The
        /// extension is kept. The online branch also rejects names starting with
        /// ReservedNamePrefix. The online character list omits the backslash, so an online segment
        /// may contain a backslash while a non-online one may not.
        /// </summary>
        private bool IsValidPathSegment(string path, bool isOnline)
        {
            string name = path;
            char[] invalidCharacters = new char[] { '"', '#', '%', '&', '*', ':', '<', '>', '?', '/', '{', '|', '}', '~', '\\' };
            char[] invalidOnlineCharacters = new char[] { '/', ':', '*', '?', '"', '<', '>', '|', '#', '%' };

            // With no extension stripping, a path ending in '/' is always checked whole and
            // returns false in both branches; for example, 'Folder/' fails on its own '/'.
            int slashIndex = path.LastIndexOf('/');
            if (slashIndex != -1 && slashIndex + 1 != path.Length)
            {
                name = path.Substring(slashIndex + 1);
            }

            if (isOnline)
            {
                if (name.EndsWith(Resources.Messages.ReservedNameMarker()) || name.StartsWith(Resources.Messages.ReservedNamePrefix()))
                {
                    return false;
                }
                if (name.IndexOfAny(invalidOnlineCharacters) != -1)
                {
                    return false;
                }
                return true;
            }

            if (name.StartsWith(Resources.Messages.ReservedNameMarker()) || name.StartsWith(Resources.Messages.ReservedNamePrefix()))
            {
                return false;
            }
            if (name.EndsWith(Resources.Messages.ReservedNameMarker()))
            {
                return false;
            }
            if (name.IndexOfAny(invalidCharacters) != -1)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// The limits depend on the target. Online allows a final segment of up to 256 characters
        /// and a whole path of up to 250; otherwise the limits are 128 and 260. Each bound is
        /// inclusive, because only a greater length fails.
        /// </summary>
        private bool IsWithinLengthLimits(string path, bool isOnline)
        {
            // name stays empty when the path has no '/' or ends with one, so only the whole-path
            // limit applies in those cases. For example, a 200-character name with no slash passes
            // the non-online check even though it exceeds 128.
            string name = string.Empty;

            int slashIndex = path.LastIndexOf('/');
            if (slashIndex != -1 && slashIndex + 1 != path.Length)
            {
                name = path.Substring(slashIndex + 1);
            }

            if (isOnline)
            {
                if (name.Length > 256)
                {
                    return false;
                }
                if (path.Length > 250)
                {
                    return false;
                }
                return true;
            }

            // Example: 'Lib/' plus a 130-character name is 134 characters long. That meets the 260
            // path limit, but the 130-character segment exceeds 128, so the method returns false.
            if (name.Length > 128)
            {
                return false;
            }
            if (path.Length > 260)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Validates the current settings.
        /// </summary>
        public RunTaskResult ValidateTaskSettings(ExportContracts.ImportTaskBase taskBase)
        {
            // taskBase is dereferenced here, outside every try block, so a null taskBase throws to
            // the caller instead of producing an Error result.
            ExportSubFolder = taskBase.GetTaskName();
            
            // Error is the default result. It stays when an exception reaches the outer catch, and
            // also when Result matches none of the values mapped below.
            RunTaskResult taskResult = RunTaskResult.Error;
            try
            {
                // A taskBase that is not an ImportJob throws InvalidCastException here. The outer
                // catch logs it, RunImport is never called and the method returns Error.
                activityTask = (ImportJob)taskBase;
                // The start notifications have their own try, so a failure in them is logged and
                // validation continues. The post-invocation live-log entry below is outside that
                // try; if it threw, control would go to the outer catch and skip RunImport.
                try
                {
                    TaskRunnerEventSource.OnTaskStart(true);
                    TaskRunnerEventSource.OnTaskLivelogCreation(Resources.Messages.TaskRunnerActionPre_Validateinvocation(),"","",0,0,"","","","");
                    Resources.ActivityLog.LogImportStartTask();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileValidateTaskSettings(), taskBase.GetTaskName(), ex.Message);

                }
                TaskRunnerEventSource.OnTaskLivelogCreation(Resources.Messages.TaskRunnerActionPost_Validateinvocation(), "", "", 0, 0, "", "", "", "");

                // ExportBaseName is created up front. SaveXml later builds its output path by
                // appending the BatchImportDataFile name to this value.
                if (!Directory.Exists(ExportBaseName))
                {
                    Directory.CreateDirectory(ExportBaseName);
                }


                if (OverwriteExisting)
                {
                    // Toggles TaskType. If TaskType already starts with TempFolderPrefix, it is
                    // replaced by the job's plain task type; otherwise the prefix is prepended to
                    // the job's task type. With a job type of 'Import', a TaskType of 'Import'
                    // becomes the prefix plus 'Import', and a second call with OverwriteExisting
                    // set turns it back into 'Import'.
                    TaskType = TaskType.StartsWith(Resources.Messages.TempFolderPrefix()) ? activityTask.GetTaskType() : string.Concat(Resources.Messages.TempFolderPrefix(), activityTask.GetTaskType());
                    activityTask.isCloneTask = true;
                }
                try
                {
                    if (activityTask != null)
                    {
                        // Each settings group is read in its own try. A failure in one group is
                        // logged with that group's label and the remaining groups are still read.
                        // The fields of a failed group keep whatever values they held before this
                        // call.
                        try
                        {
                            observerSettings = ProductGlobalSettings.ReadObserverSettings();
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileGettingObserverSettings(), new object[] { Resources.Messages.Observer(), ex.Message });
                        }
                        try
                        {
                            UserName2 = activityTask.GetConnectionSettings();
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileGettingObserverSettings(), new object[] { Resources.Messages.Connection(), ex.Message });
                        }
                        try
                        {
                            if (activityTask.ConnectionOptions != null)
                            {
                                enableSharePointOnline = activityTask.ConnectionOptions.EnableSharePointOnline;
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileGettingObserverSettings(), new object[] { Resources.Messages.ConnectionOptions(), ex.Message });
                        }
                        try
                        {
                            if (activityTask.SiteCollectionOptions != null)
                            {
                                sourceSiteCollectionURL = activityTask.SiteCollectionOptions.SiteCollectionURL;
                                SourceFolder = activityTask.SiteCollectionOptions.SourceFolder;
                                SourceFileName = activityTask.SiteCollectionOptions.SourceFileName;
                                exceptionIndicator = activityTask.SiteCollectionOptions.ExceptionIndicator;
                                authenticationMode = activityTask.SiteCollectionOptions.AuthenticationMode;
                                invalidatePublishVersioning = activityTask.SiteCollectionOptions.InvalidatePublishVersioning;
                                processingOption = activityTask.SiteCollectionOptions.ProcessingOption;
                                bufferingOption = TextToBufferingOption(activityTask.SiteCollectionOptions.BufferingOption);
                                retryCount = activityTask.SiteCollectionOptions.RetryCount;
                                // A RetryCount of zero or less turns retries off, and any positive
                                // count turns them on. The threshold below follows the same rule
                                // with ThresholdCount.
                                isRetryEnabled = retryCount > 0;
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileGettingObserverSettings(), new object[] { Resources.Messages.SiteCollectionOptions(), ex.Message });
                        }
                        // The metadata and import-option blocks have no try of their own. An
                        // exception in either goes to the catch after the else branch. That catch
                        // skips every later block, meaning all three permission reads and both
                        // naming rules, while RunImport still runs afterwards.
                        if (activityTask.MetadataMappingSettings != null)
                        {
                            // destinationSource is taken only for the apply-taxonomy, online
                            // protection, document import and online content import task types.
                            // For any other type it keeps its previous value, while the threshold
                            // below is read for every type.
                            if (activityTask.GetTaskType() == Resources.Messages.DKS_TaskSource_DocApplyTaxonomyFile() || activityTask.GetTaskType() == Resources.Messages.DKS_SPOTaskSource_DocProtectionFile() || activityTask.GetTaskType() == Resources.Messages.DKS_TaskType_DocImport() || activityTask.GetTaskType() == Resources.Messages.DKS_TaskType_SPOContentImport())
                            {
                                destinationSource = activityTask.MetadataMappingSettings.ColumnMappingSource;
                            }
                            
                            thresholdCount = activityTask.MetadataMappingSettings.ThresholdCount;
                            isThresholdEnabled = thresholdCount > 0;
                        }

                        if (activityTask.ImportOptions != null)
                        {
                            // The job's ImportOptions is switched in place to UseMappingTemplate.
                            // The mapping settings are then built from the job's own metadata
                            // settings and column mapping.
                            activityTask.ImportOptions.ColumnMappingOption = ColumnMappingOptions.UseMappingTemplate;
                            mappingSettings = MappingSettings.ReadSettings("");
                            mappingSettings.MetadataSettings = activityTask.GetMetadataSettings();
                            mappingSettings.ColumnMapping = activityTask.GetColumnMapping();
                            PasswordText = activityTask.ImportOptions.MetadataMappingOptions;
                            ConnectionString = activityTask.ImportOptions.ColumnDefaultValueOptions;

                        }

                        try
                        {
                            if (activityTask.PermissionMappingSettings != null)
                            {
                                // Each of the three permission reads calls ReadSettings on a
                                // different mapping with a different pair of flags and keeps a
                                // different list: the domain list here, the user list next and the
                                // permission list last.
                                PermissionsMappingSettings mg = PermissionsMappingSettings.ReadSettings(activityTask.PermissionMappingSettings.TrusteeMapping, false, true);
                                if (mg != null && mg.PermissionsMapping != null)
                                {
                                    trusteeDomainMappings = mg.PermissionsMapping.DomainsList;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileGettingObserverSettings(), new object[] { Resources.Messages.TrusteeDomainMapping(), ex.Message });
                        }
                        try
                        {
                            if (activityTask.PermissionMappingSettings != null)
                            {
                                PermissionsMappingSettings mg = PermissionsMappingSettings.ReadSettings(activityTask.PermissionMappingSettings.TrusteeUserMapping, true, false);
                                if (mg != null && mg.PermissionsMapping != null)
                                {
                                    trusteeMappings = mg.PermissionsMapping.UsersList;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileGettingObserverSettings(), new object[] { Resources.Messages.TrusteeUserMapping(), ex.Message });

                        }

                        try
                        {
                            if (activityTask.PermissionMappingSettings != null)
                            {
                                PermissionsMappingSettings mg = PermissionsMappingSettings.ReadSettings(activityTask.PermissionMappingSettings.ReadPermissionMapping, false, false);
                                if (mg != null && mg.PermissionsMapping != null)
                                {
                                    readPermissionMappings = mg.PermissionsMapping.PermissionsList;
                                    IsActive = ((MappingBase)(mg)).IsDefaultMapping();
                                }
                                // Copied whenever PermissionMappingSettings exists, even when
                                // ReadSettings returned null or a mapping without
                                // PermissionsMapping. In that case readPermissionMappings and
                                // IsActive are left as they were.
                                permissionMappingOption = activityTask.PermissionMappingSettings.PermissionMappingOptions;
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileGettingObserverSettings(), new object[] { Resources.Messages.ReadPermissionsMapping(), ex.Message });
                        }

                        try
                        {
                            // A null SiteCollectionOptions or NamingRuleName throws here; the
                            // throw is logged under the NSRuleName label and ImportTag is left
                            // unchanged. When the template lookup returns null, ExportOptions is
                            // set to true and ImportTag holds the quoted name followed by the
                            // NamingRuleDontExist text. Otherwise ImportTag holds the trimmed rule
                            // name.
                            if (!string.IsNullOrEmpty(activityTask.SiteCollectionOptions.NamingRuleName.Trim()))
                            {
                                ExportContracts.ExpressionValidator settingManager = new ExportContracts.ExpressionValidator();
                                nsTemplate = settingManager.GetTemplate(activityTask.SiteCollectionOptions.NamingRuleName);
                                if (nsTemplate == null)
                                {
                                    ExportOptions = true;
                                    ImportTag = StringFormat.Quotes(activityTask.SiteCollectionOptions.NamingRuleName.Trim()) + Resources.Messages.NamingRuleDontExist();
                                }
                                else
                                {
                                    ImportTag = activityTask.SiteCollectionOptions.NamingRuleName.Trim();
                                }

                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileGettingObserverSettings(), new object[] { Resources.Messages.NSRuleName(), ex.Message });
                        }

                        try
                        {
                            // Follows the same pattern for the rule named in the metadata mapping
                            // settings. The template goes into nsTemplateForPermissions, and
                            // either the name or the not-found text goes into DefaultNumberFormat.
                            // Both lookups write the shared ExportOptions flag, so it ends up true
                            // if either rule is missing.
                            if (!string.IsNullOrEmpty(activityTask.MetadataMappingSettings.NamingRuleName.Trim()))
                            {
                                ExportContracts.ExpressionValidator settingManager = new ExportContracts.ExpressionValidator();
                                nsTemplateForPermissions = settingManager.GetTemplate(activityTask.MetadataMappingSettings.NamingRuleName);
                                if (nsTemplateForPermissions == null)
                                {
                                    ExportOptions = true;
                                    DefaultNumberFormat = StringFormat.Quotes(activityTask.MetadataMappingSettings.NamingRuleName.Trim()) + Resources.Messages.NamingRuleDontExist();
                                }
                                else
                                {
                                    DefaultNumberFormat = activityTask.MetadataMappingSettings.NamingRuleName.Trim();
                                }

                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileGettingObserverSettings(), new object[] { Resources.Messages.NSRuleNameForPermission(), ex.Message });
                        }
                    }
                    else
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileGettingObserverSettings(), new object[] { Resources.Messages.TheTaskDefinitionFileContentNotInRightFormat(), Resources.Messages.PleaseChooseTheTaskdefinitionFileFromTaskDefinitionFilesTab() });
                    }


                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileGettingObserverSettings(), new object[] { Resources.Messages.TheTaskDefinitionFileContentNotInRightFormat(), ex.Message });
                }
                // RunImport runs even when some settings blocks above failed, because each of
                // those failures was caught and logged. The outcome is read back from Result.
                RunImport();
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileValidateTaskSettings(), Result.ToString());
                // Complete maps to Success, CouldntContinue or None to Error,
                // InCompleteByEvalLimit to Incomplete and InCompleteByCancellation to Cancelled.
                // Any other Result value keeps the Error default.
                if (Result == ExportResult.Complete)
                {
                    taskResult = RunTaskResult.Success;
                }
                else if (Result == ExportResult.CouldntContinue || Result == ExportResult.None)
                {
                    taskResult = RunTaskResult.Error;
                }
                else if (Result == ExportResult.InCompleteByEvalLimit)
                {
                    taskResult = RunTaskResult.Incomplete;
                }
                else if (Result == ExportResult.InCompleteByCancellation)
                {
                    taskResult = RunTaskResult.Cancelled;
                }
                // percentComplete reaches 100 only on this path. An exception anywhere earlier in
                // the outer try leaves it untouched.
                percentComplete = 100;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileValidateTaskSettings(), taskBase.GetTaskName(), ex.Message);
            }
            // Logged on every path that returns, including after the outer catch, so the log
            // always shows the value handed back.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_WhileValidateTaskSettings(), taskResult.ToString());
            return taskResult;
        }


        /// <summary>
        /// Returns the data set that BuildSchema creates. It is null until BuildSchema has run, and
        /// each call to BuildSchema replaces it with a new instance.
        /// </summary>
        public DataSet ResultData
        {
            get
            {
                return batchImportDataset;
            }
        }

        /// <summary>
        /// Builds the result data set
        /// </summary>
        private void BuildSchema()
        {
            batchImportDataset = new DataSet(Resources.Messages.DatasetName());

            // Every column is a string with an empty default that maps to an XML attribute, so
            // WriteXml emits each row as one element whose values are attributes.
            systemInformationTable = new DataTable(Resources.Messages.DatasetSystemInformationTable());
            systemInformationTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeBatchFileExischeck(), typeof(string), string.Empty, MappingType.Attribute));
            systemInformationTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeMetadataFileExischeck(), typeof(string), string.Empty, MappingType.Attribute));
            systemInformationTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributePathFieldCheck(), typeof(string), string.Empty, MappingType.Attribute));
            systemInformationTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributePathFieldValidation(), typeof(string), string.Empty, MappingType.Attribute));
            systemInformationTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeDestinationPathFieldCheck(), typeof(string), string.Empty, MappingType.Attribute));
            systemInformationTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeDestinationPathFieldValidation(), typeof(string), string.Empty, MappingType.Attribute));
            systemInformationTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeMetadataFieldRead(), typeof(string), string.Empty, MappingType.Attribute));
            systemInformationTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeIsNamingRuleAssociated(), typeof(string), string.Empty, MappingType.Attribute));

            libraryDetailsTable = new DataTable(Resources.Messages.DatasetLibraryInformationTable());
            libraryDetailsTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeDestinationLibraryName(), typeof(string), string.Empty, MappingType.Attribute));
            libraryDetailsTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeLibraryAccessibility(), typeof(string), string.Empty, MappingType.Attribute));
            libraryDetailsTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeLibrarySettingsRead(), typeof(string), string.Empty, MappingType.Attribute));
            libraryDetailsTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeLibraryColumnsRead(), typeof(string), string.Empty, MappingType.Attribute));
            libraryDetailsTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeLibraryContentTypeRead(), typeof(string), string.Empty, MappingType.Attribute));
            libraryDetailsTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeLibraryMetadataSystemDate(), typeof(string), string.Empty, MappingType.Attribute));
            libraryDetailsTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeLibraryMetadataSystemUser(), typeof(string), string.Empty, MappingType.Attribute));
            libraryDetailsTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeLibraryColumnUnMatchStatus(), typeof(string), string.Empty, MappingType.Attribute));
            libraryDetailsTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeLibraryFailedLocationStatus(), typeof(string), string.Empty, MappingType.Attribute));

            columnDetailsTable = new DataTable(Resources.Messages.DatasetLibraryColumnDetailsTable());
            // The library name is Hidden in the two child tables. It still holds the join value
            // for the relations, but it is left out of the XML, where nesting under the library
            // element already shows it.
            columnDetailsTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeDestinationLibraryName(), typeof(string), string.Empty, MappingType.Hidden));
            columnDetailsTable.Columns.Add(new DataColumn(Resources.Messages.DatasetLibraryColumnNames(), typeof(string), string.Empty, MappingType.Attribute));

            invalidLocationTable = new DataTable(Resources.Messages.DatasetLibraryFailedLocationDetailsTable());
            invalidLocationTable.Columns.Add(new DataColumn(Resources.Messages.DatasetAttributeDestinationLibraryName(), typeof(string), string.Empty, MappingType.Hidden));
            invalidLocationTable.Columns.Add(new DataColumn(Resources.Messages.DatasetLibraryFailedLocationNames(), typeof(string), string.Empty, MappingType.Attribute));


            // add 4 tables to dataset
            batchImportDataset.Tables.Add(systemInformationTable);
            // After the tables are added, the library table gets its name column as primary key.
            // That key is what lets UpdateTaskLibraryActivity find a library's row with Rows.Find.
            batchImportDataset.Tables.Add(libraryDetailsTable);
            batchImportDataset.Tables.Add(columnDetailsTable);
            batchImportDataset.Tables.Add(invalidLocationTable);

            // set library table as primary key
            libraryDetailsTable.PrimaryKey = new DataColumn[] { libraryDetailsTable.Columns[Resources.Messages.DatasetAttributeDestinationLibraryName()] };


            // PARENT
            DataRelation library_systemRelation = new DataRelation(Resources.Messages.DatasetRelation_LibrarySystemInformation(), libraryDetailsTable.Columns[Resources.Messages.DatasetAttributeDestinationLibraryName()], columnDetailsTable.Columns[Resources.Messages.DatasetAttributeDestinationLibraryName()]);
            library_systemRelation.Nested = true;

            // Both relations run from the library table's name column to the name column of a
            // child table. Nested makes WriteXml place each child row inside its library element.
            // Once the relations are added, their foreign-key constraints require a child row's
            // library name to exist in the library table already; otherwise adding the row throws.
            DataRelation library_columnsRelation = new DataRelation(Resources.Messages.DatasetRelation_LibraryFailedLocation(), libraryDetailsTable.Columns[Resources.Messages.DatasetAttributeDestinationLibraryName()], invalidLocationTable.Columns[Resources.Messages.DatasetAttributeDestinationLibraryName()]);
            library_columnsRelation.Nested = true;

            // relations
            batchImportDataset.Relations.Add(library_systemRelation);
            batchImportDataset.Relations.Add(library_columnsRelation);
        }

        /// <summary>
        /// Does nothing unless IsTaskValidationRun is true. The final data-set call also accepts the
        /// column table, which is not listed on its own.
        /// </summary>
        private void CommitChanges()
        {
            if (IsTaskValidationRun == true)
            {
                // AcceptChanges marks added or modified rows Unchanged and removes deleted ones.
                // None of these calls checks for null, so BuildSchema must have run before this
                // point.
                systemInformationTable.AcceptChanges();
                libraryDetailsTable.AcceptChanges();
                invalidLocationTable.AcceptChanges();
                batchImportDataset.AcceptChanges();
            }
        }
        /// <summary>
        /// Writes the result data set as UTF-16 XML, only when IsTaskValidationRun is true.
        /// </summary>
        private void SaveXml()
        {
            
            if (IsTaskValidationRun == true)
            {
                XmlTextWriter xlWriter = null;
                try
                {                   
                    // The path is ExportBaseName and the BatchImportDataFile name joined with no
                    // separator added. ExportBaseName therefore has to end with a directory
                    // separator for the file to land inside that folder.
                    xlWriter = new XmlTextWriter(string.Concat(ExportBaseName, Resources.Messages.BatchImportDataFile()), Encoding.Unicode);
                    batchImportDataset.WriteXml(xlWriter);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurred_plcMsgBoxExeptionMessagesDataset(), ex.Message);
                }
                finally
                {
                    // The writer is flushed and closed in finally, so a write that failed partway
                    // still leaves a closed file holding what was written.
                    if (xlWriter != null)
                    {
                        xlWriter.Flush();
                        xlWriter.Close();
                        xlWriter = null;
                    }

                }

            }
        }

        /// <summary>
        /// Update the result of the task activity
        /// </summary>
        /// <param name="activityName">activity being performed</param>
        /// <param name="activity">result indicating whether the activity succeeded or failed</param>
        public void UpdateTaskActivity(TaskActivityType activityName, string activity)
        {           
            // Calls are ignored unless IsTaskValidationRun is true and BuildSchema has created the
            // system information table.
            if (IsTaskValidationRun == true)
            {
                if ((systemInformationTable != null))
                {

                    DataRow infoTableRow = null;
                    try
                    {
                        // The system information table holds a single row. The first call creates
                        // it and later calls reuse row 0, so each activity overwrites its own
                        // column and leaves the other columns as they were.
                        if (systemInformationTable.Rows.Count == 0)
                        {
                            infoTableRow = systemInformationTable.NewRow();
                            systemInformationTable.Rows.Add(infoTableRow);
                        }
                        else
                        {
                            infoTableRow = systemInformationTable.Rows[0];
                        }

                        if (infoTableRow != null)
                        {

                            switch (activityName)
                            {
                                case TaskActivityType.DoesMetadataFileExist:

                                    infoTableRow[Resources.Messages.DatasetAttributeMetadataFileExischeck()] = activity;
                                    break;
                                case TaskActivityType.DoesBatchFileExist:

                                    infoTableRow[Resources.Messages.DatasetAttributeBatchFileExischeck()] = activity;
                                    break;
                                case TaskActivityType.PathFieldCheck:

                                    infoTableRow[Resources.Messages.DatasetAttributePathFieldCheck()] = activity;
                                    break;
                                case TaskActivityType.PathFieldValidate:

                                    infoTableRow[Resources.Messages.DatasetAttributePathFieldValidation()] = activity;
                                    break;
                                case TaskActivityType.DestinationPathFieldCheck:

                                    infoTableRow[Resources.Messages.DatasetAttributeDestinationPathFieldCheck()] = activity;
                                    break;
                                case TaskActivityType.DestinationPathFieldValidate:

                                    infoTableRow[Resources.Messages.DatasetAttributeDestinationPathFieldValidation()] = activity;
                                    break;
                                case TaskActivityType.ReadMetadataFields:

                                    infoTableRow[Resources.Messages.DatasetAttributeMetadataFieldRead()] = activity;
                                    break;
                                case TaskActivityType.IsNamingRulesAssociated:

                                    infoTableRow[Resources.Messages.DatasetAttributeIsNamingRuleAssociated()] = activity;
                                    break;
                                default:

                                    // An activity without a column here is logged as undefined.
                                    // The row is still accepted and committed below.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurredWhileUpdatingActivityResult(), Resources.Messages.ActivityIsUndefined());
                                    break;

                            }
                            infoTableRow.AcceptChanges();
                            systemInformationTable.AcceptChanges();
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurredWhileUpdatingActivityResult(), ex.Message);
                    }
                    finally
                    {

                        // CommitChanges runs even after a caught exception, accepting whatever was
                        // changed before the failure.
                        CommitChanges();
                    }


                }
            }

        }

        /// <summary>
        /// Update the library details of the target library
        /// </summary>
        public void UpdateTaskLibraryActivity(TaskLibraryActivityType activityName, string libraryName, string activityValue)
        {
            // There are three paths. LibraryColumnUnMatch and LibraryFailedLocation each append a
            // row of library name and value to their child table, and repeated pairs are kept as
            // separate rows. Every other activity finds or creates the library's row by primary
            // key and sets one column on it.
            if (IsTaskValidationRun == true)
            {
                DataRow infoTableRow = null;
                if (activityName == TaskLibraryActivityType.LibraryColumnUnMatch)
                {
                    try
                    {
                        if (columnDetailsTable != null)
                        {
                            // This append needs a libraryDetailsTable row with the same name.
                            // Without one, the relation's foreign-key constraint throws and the
                            // error is logged under the column details label.
                            columnDetailsTable.Rows.Add(new object[] { libraryName, activityValue });
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurredWhileUpdatingLibraryActivityResult(), Resources.Messages.ErrorOccurred_ColumndetailsTable(), ex.Message);
                    }
                    finally
                    {
                        if (columnDetailsTable != null)
                        {
                            columnDetailsTable.AcceptChanges();
                        }
                    }
                }
                else
                {
                    if (activityName == TaskLibraryActivityType.LibraryFailedLocation)
                    {
                        try
                        {
                            if (invalidLocationTable != null)
                            {
                                // The same rule applies here: the library row must already exist,
                                // or the add throws and is logged.
                                invalidLocationTable.Rows.Add(new object[] { libraryName, activityValue });
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurredWhileUpdatingLibraryActivityResult(), Resources.Messages.ErrorOccurre_LibraryFailedLocation(), ex.Message);
                        }
                        finally
                        {
                            if (invalidLocationTable != null)
                            {
                                invalidLocationTable.AcceptChanges();
                            }
                        }
                    }
                    else
                    {
                        if (libraryDetailsTable != null)
                        {
                            try
                            {
                                // Rows.Find uses the primary key set in BuildSchema. For example,
                                // a first LibraryAccessbility call for 'Docs' creates the 'Docs'
                                // row and sets its accessibility column. A later
                                // LibrarySettingsRead call for 'Docs' finds that row and sets only
                                // its settings column.
                                infoTableRow = libraryDetailsTable.Rows.Find(libraryName);
                                if (infoTableRow == null)
                                {
                                    infoTableRow = libraryDetailsTable.NewRow();
                                    infoTableRow[Resources.Messages.DatasetAttributeDestinationLibraryName()] = libraryName;
                                    libraryDetailsTable.Rows.Add(infoTableRow);

                                }

                                switch (activityName)
                                {
                                    case TaskLibraryActivityType.LibraryAccessbility:
                                        infoTableRow[Resources.Messages.DatasetAttributeLibraryAccessibility()] = activityValue;
                                        break;
                                    case TaskLibraryActivityType.LibrarySettingsRead:
                                        infoTableRow[Resources.Messages.DatasetAttributeLibrarySettingsRead()] = activityValue;
                                        break;
                                    case TaskLibraryActivityType.LibraryColumnsRead:
                                        infoTableRow[Resources.Messages.DatasetAttributeLibraryColumnsRead()] = activityValue;
                                        break;
                                    case TaskLibraryActivityType.LibraryContentTypeRead:
                                        infoTableRow[Resources.Messages.DatasetAttributeLibraryContentTypeRead()] = activityValue;
                                        break;
                                    case TaskLibraryActivityType.LibraryMetadataSystemDate:
                                        infoTableRow[Resources.Messages.DatasetAttributeLibraryMetadataSystemDate()] = activityValue;
                                        break;
                                    case TaskLibraryActivityType.LibraryMetadataSystemUser:
                                        infoTableRow[Resources.Messages.DatasetAttributeLibraryMetadataSystemUser()] = activityValue;
                                        break;
                                    case TaskLibraryActivityType.LibraryColumnUnMatchStatus:
                                        infoTableRow[Resources.Messages.DatasetAttributeLibraryColumnUnMatchStatus()] = activityValue;
                                        break;
                                    case TaskLibraryActivityType.LibraryFailedLocationStatus:
                                        infoTableRow[Resources.Messages.DatasetAttributeLibraryFailedLocationStatus()] = activityValue;
                                        break;
                                    // An undefined activity is logged, but a row created above for
                                    // a new library name stays in the table with only its name
                                    // filled.
                                    default:
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurredWhileUpdatingLibraryActivityResult(), Resources.Messages.ActivityIsUndefined());
                                        break;
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.EnableLogging(), Resources.Messages.ErrorOccurredWhileUpdatingLibraryActivityResult(), Resources.Messages.Columndetails(), ex.Message);
                            }
                            finally
                            {
                                // AcceptChanges runs in finally, so a row added before a failure
                                // is kept.
                                libraryDetailsTable.AcceptChanges();
                            }
                        }
                    }
                }
                // CommitChanges touches all four tables. On this path, BuildSchema must therefore
                // have run even when the null checks above skipped the update.
                CommitChanges();
            }
        }


        /// <summary>
        /// Exposes the task's Settings object. ValidateTaskSettings raises its task-start and
        /// live-log events through this property.
        /// </summary>
        public ExportContracts.ExportSettings TaskRunnerEventSource
        {
            get { return Settings; }
        }

    }
}
