/*
 * Runs one named import job from start to finish and turns its outcome into a RunTaskResult, and
 * also lets a caller ask for a running job to stop. RunTask first logs version information and
 * builds the ImportJob in task. It then copies the job's settings files and shared mapping
 * templates into ExportBaseName. Next it copies the job's settings into instance fields, calls
 * LoadDriveMappings and RunImport, and maps the Result they leave behind. Nearly every step has
 * its own try/catch that writes to ErrorLog and carries on, so a failed step just leaves the
 * fields it would have set unchanged. CancelTask only sets softCancelFlag and updates Settings; it
 * returns at once rather than waiting for the run to end.
 */
using System;
using System.IO;
using System.Net;
using App.Models;
using ExportContracts;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.Windows.Application.Logging;
using Messages = Resources.Messages;

namespace DocumentImport
{
public partial class ImportTask : AssignerBase, IImportHandler, IColumnWriter, IAssignmentProvider
{
#region Public methods
/// <summary>
/// Runs the specified task.
/// </summary>
/// <param name="taskName">The name of the task to run.</param>
/// <param name="isScheduledRun">if set to <c>true</c> the Windows credentials configured for the task are used.</param>
/// <returns>
/// RunTaskResult
/// </returns>
public RunTaskResult RunTask(string taskName, bool isScheduledRun)
{
// Set before the ImportJob is built, because both constructors below take ExportSubFolder as the
// job name.
ExportSubFolder = taskName;
// Starts as Failed, so a thrown exception, or a Result value that no branch below handles, is
// reported as Failed.
RunTaskResult result = RunTaskResult.Failed;

try
{
TaskRunnerEventSource.BeginTaskRunning(true);

// Logs the product display version; the remaining fields are filled with zeros, empty strings and
// NotApplicable.
TaskRunnerEventSource.WriteCoreApplicationInformation(
Messages.ProductDisplayVersion(),
0,
string.Empty,
string.Empty,
Messages.NotApplicable(),
Messages.NotApplicable(),
string.Empty,
0);

#region Managed File System Mappings

// A failure to set up file-system mappings is logged, and the run goes on without them.
try
{
Resources.FileSystemMappings.Initialize();
}
catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(
Messages.ModuleName(),
Messages.TaskRunnerSubModule(),
Messages.ErrorLogMessageInitializingFileSystemMappings(),
taskName,
ex.Message);
}

#endregion

TaskRunnerEventSource.WriteCoreApplicationInformation(
Messages.ApplicationVersion(),
0,
string.Empty,
string.Empty,
Messages.NotApplicable(),
Messages.NotApplicable(),
string.Empty,
0);

#region Initialize Logs

try
{
if (!Directory.Exists(ExportBaseName))
{
Directory.CreateDirectory(ExportBaseName);
}

//Capture RunTimeFiles 
if (OverwriteExisting)
{
// A blank or whitespace-only SourcePath selects the two-argument constructor.
if (SourcePath.Trim() != string.Empty)
{
task = new ImportJob(ExportSubFolder, TaskType, SourcePath);
}
else
{
task = new ImportJob(ExportSubFolder, TaskType);
}

// The job is built with the old TaskType first, and then TaskType is rewritten. If TaskType
// already starts with the AppPath prefix, it becomes the job's task path unchanged; otherwise the
// prefix is put in front of the task path. The process-management check near the end compares
// against this rewritten value.
TaskType = 
TaskType.StartsWith(Messages.AppPath())?
task.GetTaskPath():
string.Concat(Messages.AppPath(), task.GetTaskPath());

task.IsTaskRunnerServiceCall = true;
task.IsTaskRunCalledInScheduledMode = false;
// File.Copy without the overwrite flag throws if the destination already exists. The catch below
// then logs the error and skips the remaining optional mapping copies in this block.
File.Copy(task.GetTaskFilePath(), string.Concat(ExportBaseName, Messages.TaskRunTimeCaptureParseFileName()));
if (File.Exists(task.GetMappingFilePath()))
{
File.Copy(task.GetMappingFilePath(), string.Concat(ExportBaseName, Messages.TaskRunTimeCaptureMappingFileName()));
}

if (File.Exists(task.GetVersioningMappingFilePath()))
{
File.Copy(task.GetVersioningMappingFilePath(), string.Concat(ExportBaseName, Messages.TaskRunTimeVersioningMappingFileName()));
}

if (File.Exists(task.GetPermissionMappingFilePath()))
{
File.Copy(task.GetPermissionMappingFilePath(), string.Concat(ExportBaseName, Messages.TaskRunTimePermissionMappingFileName()));
}

}
else
{
// Without OverwriteExisting, the job is built without SourcePath, TaskType is not rewritten, and
// only the task file and the metadata mapping file are captured.
task = new ImportJob(ExportSubFolder, TaskType);
File.Copy(task.GetTaskFilePath(), string.Concat(ExportBaseName, Messages.TaskRunTimeCaptureParseFileName()));
if (File.Exists(task.GetMetadataMappingFilePath()))
{
File.Copy(task.GetMetadataMappingFilePath(), string.Concat(ExportBaseName, Messages.TaskRunTimeCaptureMetadataMappingFileName()));
}
}
}
catch (Exception vPathEx)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogMessageSettingsCopyCouldntLoad(), taskName, vPathEx.Message);
}

//Get Windows Credentials.
try
{
// Credentials come from CredentialStore only for scheduled runs that ask for Windows credentials;
// in every other case ColumnHandlers keeps the value it already had. If task is still null here, a
// scheduled run throws and lands in the catch below.
if (isScheduledRun && task.CredentialSettings.UseWindowsCredentials)
{
ColumnHandlers = CredentialStore.GetCredentials(task.CredentialSettings.WindowsCredentialsAlias);
credentialsAlias = task.CredentialSettings.WindowsCredentialsAlias;
}

// A direct cast: a null ColumnHandlers gives null, and any other non-NetworkCredential object
// throws InvalidCastException, which is logged below.
NetworkCredential networkCredentialWrite = (NetworkCredential)ColumnHandlers;
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogCurrentDomainUser(), string.Concat(System.Environment.UserDomainName, Messages.BackSlash(), System.Environment.UserName));

if (networkCredentialWrite == null)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogNoUserImpersonationSettings());
}
else
{
if (string.IsNullOrEmpty(networkCredentialWrite.Domain) && string.IsNullOrEmpty(networkCredentialWrite.UserName))
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogUserImpersonationSettings(), string.Concat(System.Environment.UserDomainName, Messages.BackSlash(), System.Environment.UserName));
}

else if (string.IsNullOrEmpty(networkCredentialWrite.Domain))
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogUserImpersonationSettings(), networkCredentialWrite.UserName);
}

else
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogUserImpersonationSettings(), string.Concat(networkCredentialWrite.Domain, Messages.BackSlash(), networkCredentialWrite.UserName));
}
}
}
catch (Exception exIW)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogException(), taskName, exIW.Message);
}

//Get FileSource Metadata Store 
try
{
// This checks the option as it was loaded from the job, before the settings step below forces it
// to UseMappingTemplate.
if (task.ImportOptions.SharePointColumnMappingOption == ColumnMappingOptions.UseMappingTemplate && !string.IsNullOrEmpty(task.ImportOptions.MappingTemplateName))
{
String sTemplateSourceRoot = System.IO.Path.Combine(String.Concat(AppPaths.GetSharedApplicationDataPath(), Messages.SharedMappingTemplateFolder()), task.ImportOptions.MappingTemplateName);

if (System.IO.Directory.Exists(sTemplateSourceRoot))
{
String sTemplateDestinationRoot = System.IO.Path.Combine(ExportBaseName, task.ImportOptions.MappingTemplateName);
System.IO.Directory.CreateDirectory(System.IO.Path.Combine(ExportBaseName, task.ImportOptions.MappingTemplateName));
// Directory.GetFiles returns only the top-level files, so subfolders of the template are not
// copied; existing copies are overwritten.
foreach (String sFilePath in System.IO.Directory.GetFiles(sTemplateSourceRoot))
{
FileInfo fiSource = new FileInfo(sFilePath);
System.IO.File.Copy(fiSource.FullName, String.Concat(sTemplateDestinationRoot, Messages.BackSlash(), fiSource.Name), true);
fiSource = null;
}
}
}
}
catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogCopyingManagedMetadataStore(), taskName, ex.Message);
}

//Get Domains Mapping Template 

try
{
if (!string.IsNullOrEmpty(task.PermissionSettings.DomainsMappingName))
{
// Path.Combine with a single element returns that element as it is, so the source root is just the
// shared data path joined to the domains folder name.
String oDomainsSourceRoot = System.IO.Path.Combine(new String[] { String.Concat(AppPaths.GetSharedApplicationDataPath(), Messages.SharedDomainsMappingFolder()) });

if (System.IO.Directory.Exists(oDomainsSourceRoot))
{
String oDomainsDestinationRoot = System.IO.Path.Combine(ExportBaseName, Messages.DomainsMappingFolderName());

System.IO.Directory.CreateDirectory(System.IO.Path.Combine(ExportBaseName, Messages.DomainsMappingFolderName()));
// The expected file is the mapping name plus MappingSettingsExtension. If that file is missing,
// the destination folder is still created but stays empty.
String oDomainsFilePath = System.IO.Path.Combine(oDomainsSourceRoot, String.Concat(task.PermissionSettings.DomainsMappingName, Messages.MappingSettingsExtension()));

if (System.IO.File.Exists(oDomainsFilePath))
{
// This copy does not overwrite, so an existing file at the destination throws and is logged by the
// catch below.
System.IO.File.Copy(oDomainsFilePath, String.Concat(oDomainsDestinationRoot, Messages.BackSlash(), task.PermissionSettings.DomainsMappingName, Messages.MappingSettingsExtension()));
}
}
}
}
catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogCopyingDomainsMappingTemplate(), taskName, ex.Message);
}

//Get Users Mapping Template 

try
{
if (!string.IsNullOrEmpty(task.PermissionSettings.UsersMappingName))
{
String oPermUsersSourceRoot = System.IO.Path.Combine(new String[] { String.Concat(AppPaths.GetSharedApplicationDataPath(), Messages.SharedUsersMappingFolder()) });

if (System.IO.Directory.Exists(oPermUsersSourceRoot))
{
String oPermUsersDestinationRoot = System.IO.Path.Combine(ExportBaseName, Messages.UsersMappingFolderName());
System.IO.Directory.CreateDirectory(System.IO.Path.Combine(ExportBaseName, Messages.UsersMappingFolderName()));

String oPermUsersFilePath = System.IO.Path.Combine(oPermUsersSourceRoot, String.Concat(task.PermissionSettings.UsersMappingName, Messages.MappingSettingsExtension()));

if (System.IO.File.Exists(oPermUsersFilePath))
{
// Like the domains copy, this does not overwrite an existing file.
System.IO.File.Copy(oPermUsersFilePath, String.Concat(oPermUsersDestinationRoot, Messages.BackSlash(), 
task.PermissionSettings.UsersMappingName, Messages.MappingSettingsExtension()));
}
}
}
}
catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogCopyingUserMappingTemplate(), taskName, ex.Message);
}

//Get Permissions Mapping Template 

try
{
if (!string.IsNullOrEmpty(task.PermissionSettings.PermissionsMappingName))
{
String oPermissionSourceRoot = System.IO.Path.Combine(new String[] { String.Concat(AppPaths.GetSharedApplicationDataPath(), Messages.SharedPermissionsMappingFolder()) });

if (System.IO.Directory.Exists(oPermissionSourceRoot))
{
String oPermissionDestinationRoot = System.IO.Path.Combine(ExportBaseName, Messages.PermissionsMappingFolderName());

System.IO.Directory.CreateDirectory(System.IO.Path.Combine(ExportBaseName, Messages.PermissionsMappingFolderName()));

String oPermissionFilePath = System.IO.Path.Combine(oPermissionSourceRoot, String.Concat(task.PermissionSettings.PermissionsMappingName, Messages.MappingSettingsExtension()));

if (System.IO.File.Exists(oPermissionFilePath))
{
System.IO.File.Copy(oPermissionFilePath, String.Concat(oPermissionDestinationRoot, Messages.BackSlash(), task.PermissionSettings.PermissionsMappingName, Messages.MappingSettingsExtension()));
}
}
}
}
catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogCopyingPermissionsMappingTemplate(), taskName, ex.Message);
}
#endregion

#region Initiate and Inspect Task Settings
try
{
// task can still be null if the capture block failed before any ImportJob was assigned. In that
// case none of the settings below are read, and TaskSettingsNotLoaded is logged.
if (task != null)
{
//Read the global settings.
try
{
globalSettings = ProductGlobalSettings.Load();
}
catch (Exception exNotify)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogCopiedUnableToCopyGlobalNotificationSettings(), exNotify.Message);
}

try
{
// The value from ReadGlobalServicesNotificationSettings is stored in UserName2.
UserName2 = task.ReadGlobalServicesNotificationSettings();
}
catch (Exception exNotify)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogCopiedUnableToCopyServicesNotificationSettings(), exNotify.Message);
}

try
{
if (task.CredentialSettings != null)
{
detailsReportNotification = task.CredentialSettings.DetailsReportNotification;
}
}
catch (Exception exNotify)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogCopiedFromDetailedNotification(), exNotify.Message);
}

//Source settings.
try
{
if (task.SourceSettings != null)
{
sourceEnabled = task.SourceSettings.IsEnabled;
SourceFolder = task.SourceSettings.SourceFolder;
SourceFileName = task.SourceSettings.SourceFileName;
maximumBatchSize = task.SourceSettings.MaximumBatchSize;
runInBatches = task.SourceSettings.RunInBatches;
batchTimeout = task.SourceSettings.TimeOut;
bufferSize = task.SourceSettings.BufferSize;
bufferingOption = TextToBufferingOption(task.SourceSettings.BufferingOption);
sourceRetryCount = task.SourceSettings.RetryCount;
// Retries are on only when the count is positive; for example, 0 gives false and 3 gives true.
sourceRetryEnabled = sourceRetryCount > 0;
}
}
catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogLoadingSourceSettings(), ex.Message);
}

//Target settings.
if (task.TargetSettings != null)
{
// targetFolder is taken only when the task path matches one of the four TargetTaskPath values;
// otherwise it keeps its earlier value. The retry settings are read in every case.
if (task.GetTaskPath() == Messages.TargetTaskPath1() || task.GetTaskPath() == Messages.TargetTaskPath2() || task.GetTaskPath() == Messages.TargetTaskPath3() || task.GetTaskPath() == Messages.TargetTaskPath4())
{
targetFolder = task.TargetSettings.TargetFolder;
}
targetRetryCount = task.TargetSettings.RetryCount;
targetRetryEnabled = targetRetryCount > 0;
}

// Import Mapping Settings
if (task.ImportOptions != null)
{
// Forces the mapping option on the job's ImportOptions after the template-copy step has already
// read it.
task.ImportOptions.SharePointColumnMappingOption = ColumnMappingOptions.UseMappingTemplate;
// Loads with an empty name and then replaces the metadata and column-mapping parts with the job's
// own settings.
mappingSettings = MappingSettings.Load(string.Empty);
mappingSettings.MetadataSettings = task.GetMetadataSettings();
mappingSettings.ColumnMapping = task.GetColumnMappingSettings();
PasswordText = task.ImportOptions.Password;
ConnectionString = task.ImportOptions.ConnectionString;
}

//PermissionsMappingSource
PermissionsMappingSettings oPermissionsMappingSettingsSource = null;
try
{
if (task.PermissionSettings != null)
{
// Each of the three permission mapping loads has its own try, so a failure in one does not stop
// the others. This one uses DomainsMappingName and keeps its DomainsList.
oPermissionsMappingSettingsSource = PermissionsMappingSettings.Load(task.PermissionSettings.DomainsMappingName, false, true);
if (oPermissionsMappingSettingsSource != null && oPermissionsMappingSettingsSource.PermissionsMapping != null)
{
sourcePermissionUsers = oPermissionsMappingSettingsSource.PermissionsMapping.DomainsList;
}
}
}
catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogExceptionLoadingPermissionMappingSource(), ex.Message);
}

PermissionsMappingSettings oPermissionsMappingSettingsSourceNA = null;
try
{
if (task.PermissionSettings != null)
{
oPermissionsMappingSettingsSourceNA = PermissionsMappingSettings.Load(task.PermissionSettings.UsersMappingName, true, false);
if (oPermissionsMappingSettingsSourceNA != null && oPermissionsMappingSettingsSourceNA.PermissionsMapping != null)
{
sourcePermissionUsersNA = oPermissionsMappingSettingsSourceNA.PermissionsMapping.UsersList;
}
}
}
catch(Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogImportPermissionNALoadException(), ex.Message);
}

// PermissionsMappingTarget

PermissionsMappingSettings oPermissionsMappingSettingsTarget = null;
try
{
if (task.PermissionSettings != null)
{
oPermissionsMappingSettingsTarget = PermissionsMappingSettings.Load(task.PermissionSettings.PermissionsMappingName, false, false);
if (oPermissionsMappingSettingsTarget != null && oPermissionsMappingSettingsTarget.PermissionsMapping != null)
{
targetPermissions = oPermissionsMappingSettingsTarget.PermissionsMapping.PermissionsList;
IsActive = oPermissionsMappingSettingsTarget.IsMappingActive();
}
// The update direction is set whenever PermissionSettings exists, even if the mapping itself
// failed to load or had no PermissionsMapping.
permissionUpdateDirection = task.PermissionSettings.UpdatePermissionMappingDirection;
}
}
catch(Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogImportExceptionLoadingTargetPermissions(), ex.Message);
}

//Source format.
try
{
// If SourceSettings or FormatText is null, this throws and the error is logged by the catch below.
// A blank format leaves sourceFormat and DefaultDateFormat unchanged.
if (!string.IsNullOrEmpty(task.SourceSettings.FormatText.Trim()))
{
ExpressionValidator sourceValidator = new ExpressionValidator();
// The parser gets the untrimmed text, while the emptiness check and the stored value use the
// trimmed text.
sourceFormat = sourceValidator.Parse(task.SourceSettings.FormatText);
if (sourceFormat == null)
{
// A null parse result sets ExportOptions and stores the quoted text followed by
// InvalidFormatDefaultUsed in DefaultDateFormat, instead of the format itself.
ExportOptions = true;
DefaultDateFormat = string.Concat(Pelvera.Windows.Application.Text.StringFormat.Quotes(task.SourceSettings.FormatText.Trim()), Messages.InvalidFormatDefaultUsed());
}
else
{
DefaultDateFormat = task.SourceSettings.FormatText.Trim();
}
}
}
catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogSourceFormatException(), ex.Message);
}

//Target format.
try
{
if (!string.IsNullOrEmpty(task.TargetSettings.FormatText.Trim()))
{
ExpressionValidator targetValidator = new ExpressionValidator();
// Mirrors the source-format step, but for the target format text, writing to targetFormat and
// DefaultNumberFormat.
targetFormat = targetValidator.Parse(task.TargetSettings.FormatText);
if (targetFormat == null)
{
ExportOptions = true;
DefaultNumberFormat = string.Concat(Pelvera.Windows.Application.Text.StringFormat.Quotes(task.TargetSettings.FormatText.Trim()), Messages.InvalidFormatDefaultUsed());
}
else
{
DefaultNumberFormat = task.TargetSettings.FormatText.Trim();
}
}
}
catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogTargetFormatException(), ex.Message);
}
}
else
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), 
Messages.ErrorLogExceptionAssigningTaskImportSetting(), taskName, Messages.TaskSettingsNotLoaded());
}
}
catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), 
Messages.ErrorLogExceptionAssigningTaskImportSetting(), taskName, ex.Message);
}
#endregion

// Reports zero progress in Calculation state before the import begins.
ReportProgress(Messages.PreparingImport(), 0L, UIUpdateState.Calculation);

try 
{
// Drive mappings are loaded before RunImport. If either throws, the error is logged and Result is
// still read below, whatever value it holds at that point.
LoadDriveMappings();
RunImport();
}
catch (Exception ex)            
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogImportException(), ex.Message);
}

if (Result == ExportResult.Complete)
{
result = RunTaskResult.Succeeded;
}
else if (Result == ExportResult.CouldntContinue || Result == default(ExportResult))
{
result = RunTaskResult.Failed;
}
else if (Result == ExportResult.InCompleteByEvalLimit)
{
result = RunTaskResult.Warning;
}
else if (Result == ExportResult.InCompleteByCancellation)
{
result = RunTaskResult.Canceled;
}
else if (Result == ExportResult.CompletedWithWarnings)
{
result = RunTaskResult.SucceededWithWarnings;
}
}
catch (Exception ex)
{
// An exception that escapes the steps above leaves result at its last value, usually the initial
// Failed, and the run still goes on to process management.
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), taskName, ex.Message);
}

ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), result.ToString());

#region ProcessManagement
try
{
// Process management is skipped when TaskType, as rewritten above, equals either temporary-folder
// value.
if (TaskType != Messages.TaskProcessTmpFolder() && TaskType != Messages.TaskProcessTmpFolder2())
{
// Canceled and Warning results skip the source listing; only Succeeded, Failed and
// SucceededWithWarnings reach it.
if (result == RunTaskResult.Succeeded || result == RunTaskResult.Failed || result == RunTaskResult.SucceededWithWarnings)
{
MoveProcessResult vMoveProcessResult = GetSourceFileListing();
if (vMoveProcessResult == MoveProcessResult.Incomplete)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.MoveProcessSubModule(), Messages.ErrorLogIncompleteFolderEvaluation(), result.ToString());
// An incomplete folder evaluation downgrades any of those three results to Failed.
result = RunTaskResult.Failed;
}
}
}
}

catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskRunnerSubModule(), Messages.ErrorLogProcessManagementException(), taskName, ex.Message);
}
#endregion

return result;
}

/// <summary>
/// Cancels the task previously started using <see cref="RunTask(String,Boolean)"/>.
/// </summary>
public bool CancelTask()
{
try
{
// Only sets the flag and updates Settings; it does not wait for RunTask to stop.
softCancelFlag = true;
Settings.SetInterruptTaskImportState(false);
}
catch (Exception ex)
{
ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ModuleName(), Messages.TaskCancellationSubModule(), ex.Message);
}

// Returns false on every path, whether the two steps above succeeded or were logged as an
// exception.
return false;
}

#endregion
}
}
