/*
 * Decides for one document file whether and how to upload it, then sends it and records the
 * outcome in shared result fields. UploadFile calls FinishItemExport and then TryPrepareFile.
 * TryPrepareFile applies the existing-file and checked-out options: it either writes a skip or
 * failure result and stops, or sets resultCode and the action fields and lets the upload go on.
 * ProcessUploadResponse applies metadata, calls DocumentFile.Upload, updates the counters and
 * checks the file back in. UploadFile then appends the pending notes and writes the result, and
 * every step reads and overwrites the same instance fields.
 */
using System;
using System.IO;
using System.Net;

namespace App.Migration
{
public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
{
    /// <summary>
    /// Returns true when the upload should go ahead, with resultCode and resultMessage already set
    /// for the report. Returns false after it has written a skip (code 2) or failure (-3, -4)
    /// result itself and advanced progress. isPrepared makes the first call for an existing file
    /// apply the conflict options, while a later call only checks the file in and reports it as
    /// updated.
    /// </summary>
    private bool TryPrepareFile
    (DocumentFile file, double progressStep)
    {bool suppressResult =false;
// && binds tighter than ||, so suppression applies when both web part options are NoMigration, or
// when permissions are migrated and the field-mapping server version is above zero. A suppressed
// result stores 0 instead of 1 or 3.
actionMessage =
string.Empty;actionCode=
0;if(
ExportConfig.Webparts.option==Pelvera.XPlica.Exporting.Model.SPWebpartOptions.NoMigration&&
ExportConfig.Webparts.pageWebparts==Pelvera.XPlica.Exporting.Model.SPPageWebpartOptions.NoMigration||
ExportConfig.PermissionSettings.option!=Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate&&
(int)FieldMappingSource.GetContext().GetVersion().GetServerVersion()>0){suppressResult=
true;}if(!file.Exists()){isPrepared=
true;resultCode=
suppressResult?0:1;resultMessage=
Strings.CreatedMessage();resultDetail=
"";actionCode=
1;actionMessage=
Strings.CreatedMessage();
// A file not yet at the target is reported as created. Everything after this else handles an
// existing file, and for list template 117 with the Replace workflow option RunVersionStep does
// the replacement before any file option is looked at.
isWritten=true;}else
{if(!isPrepared){isPrepared=true;if(SiteSettings.GetListTemplate()==117&&
ExportConfig.SharePointContentOptions.ExistingWorkflows==Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowsConflict.Replace){if
(!RunVersionStep(file)){resultCode=-3;resultMessage=Strings.WorkflowReplaceFailedMessage();
// This failure exit, like the others here, writes the result, advances progress and sets
// isListRuleActive before returning false, and UploadFile writes no second result for it.
WriteResult();progress+=progressStep;
UpdateProgress();isListRuleActive=
true;return false;}file.ResetStatus();isDateRuleActive=false;resultCode=
suppressResult?0:3;resultMessage=Strings.WorkflowReplacedMessage();resultDetail="";actionCode=3;actionMessage=Strings.WorkflowReplacedMessage();
// Post-processing runs only when the site server version is below 2 or the site requires it.
// RunGuardedPostProcess restores the result fields afterwards, so it cannot change what is
// reported.
isWritten=true;if((int)SiteSettings.GetContext().GetVersion().GetServerVersion()<2||SiteSettings.RequiresPostProcess()){RunGuardedPostProcess(file);}return true;}switch(ExportConfig.FileOptions.Option){case
Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.DontOverwrite:if(!file.Exists()){
// DontOverwrite checks Exists again, and an existing file is reported as skipped with its URL and
// name, with no upload.
break;}resultCode=2;resultMessage=Strings.SkippedMessage();targetUrl=
file.GetUrl();targetName=file.
GetName
();
// skippedCount rises only on the two skip exits, DontOverwrite and LeaveAsIs.
skippedCount++;WriteResult();progress+=progressStep;
// If the file is checked out and RunUploadStep fails, the owner is noted: with resultDetail "X"
// and user "U", checkedOutNote is "X" followed by CheckedOutByFormat filled with "U". The note is
// used only if RunVersionStep then fails.
UpdateProgress();return false;case
Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.Overwrite:string checkedOutNote =
"";if(file.IsCheckedOut()&&
file.GetCheckOuts().Count
>0&&!RunUploadStep(file)){checkedOutNote=
resultDetail+string.Format(Strings.CheckedOutByFormat(),
file.GetCheckedOutUser());}if(!RunVersionStep(file)){resultCode=-3;resultMessage=Strings.OverwriteFailedMessage();if
(checkedOutNote!=
""){resultDetail=
checkedOutNote+
Strings.MessageSeparator()+resultDetail;}WriteResult();progress+=progressStep;
// On failure the note was put in front of RunVersionStep's detail, joined by MessageSeparator. On
// success the note is dropped and resultDetail is cleared.
UpdateProgress();isListRuleActive=
true;return false;}file.ResetStatus();isDateRuleActive=false;resultCode=
suppressResult?0:3;resultMessage=Strings.OverwrittenMessage();resultDetail="";actionCode=3;actionMessage=Strings.OverwrittenMessage();
// isWritten marks a full overwrite, as distinct from isNewVersion, which the versioning path below
// sets.
isWritten=true;
// For a file that is not checked out, the double negation means: if the export mode equals the
// default mode, break and leave resultCode and resultMessage as they were. Otherwise target
// versioning chooses an update (code 1, isNewVersion) or an overwrite (code 3, isWritten).
break;case
Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersion:
case
Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.NewVersions:if(!file.IsCheckedOut()){if(!(ExportConfig.
GetExportMode()!=Strings.DefaultExportMode()))
{break;}if(SiteSettings.IsVersioningEnabled()){resultCode=
suppressResult?0:1;resultMessage=Strings.UpdatedMessage();resultDetail="";actionCode=1;actionMessage=Strings.UpdatedMessage();
isNewVersion=true;}else
{resultCode=
suppressResult?0:3;resultMessage=Strings.OverwrittenMessage();resultDetail="";actionCode=3;actionMessage=Strings.OverwrittenMessage();
// A checked-out file goes through UserCheckedOutAction instead, and the outer break then ends this
// case.
isWritten=true;}break;}switch(ExportConfig.FileOptions.UserCheckedOutAction)
{case
Pelvera.XPlica.Exporting.Model.FileOptions.CheckedOutUserOptions.LeaveAsIs:if(!file.Exists()){
// LeaveAsIs skips an existing checked-out file the same way DontOverwrite does.
break;}resultCode=2;resultMessage=Strings.SkippedMessage();targetUrl=
file.GetUrl();targetName=file.
GetName();
skippedCount++;WriteResult();progress+=progressStep;
// A checked-out overwrite uses RunUploadStep. On success resultCode is 3 even when suppressResult
// is set, and resultDetail and the action fields are not reset.
UpdateProgress();return false;case
Pelvera.XPlica.Exporting.Model.FileOptions.CheckedOutUserOptions.Overwrite:if(!RunUploadStep(file)){resultCode=-3;resultMessage=Strings.OverwriteFailedMessage();targetUrl=
file.GetUrl();targetName=file.
GetName();WriteResult();progress+=progressStep;
// Like the other failure exits, this one and the check-in failure below write the result and
// advance progress.
UpdateProgress();isListRuleActive=
true;return false;}file.ResetStatus();resultCode=3;resultMessage=Strings.CheckedOutOverwrittenMessage();
// A failed check-in reports -4, distinct from the -3 of overwrite failures. A successful one
// reports code 1, again regardless of suppressResult.
break;case
Pelvera.XPlica.Exporting.Model.FileOptions.CheckedOutUserOptions.CheckIn:if
(!RunCheckInStep(file)){resultCode=-4;resultMessage=Strings.CheckInFailedMessage();targetUrl=
file.GetUrl();targetName=file.
GetName();WriteResult();progress+=progressStep;
UpdateProgress();isListRuleActive=
true;return false;}file.ResetStatus();resultCode=1;resultMessage=Strings.UpdatedMessage();
// Any other checked-out action leaves the result fields unchanged. The outer switch has no default
// either, so other file options also reach the post-process check with unchanged results.
break;default:
break;}break;}}else
{if(
file.IsCheckedOut())
{if(!RunCheckInStep(file)){resultCode=-4;resultMessage=Strings.CheckInFailedMessage();
// On a repeat call, with isPrepared already true, only a checkout is cleared before the file is
// reported as updated. A failed check-in ends with -4.
WriteResult();progress+=progressStep;
UpdateProgress();isListRuleActive=
true;return false;}file.
ResetStatus
();}resultCode=
suppressResult?0:1;resultMessage=Strings.UpdatedMessage();resultDetail="";actionCode=1;actionMessage=Strings.UpdatedMessage();}if(
(int)SiteSettings.GetContext().GetVersion().GetServerVersion()<2||SiteSettings.RequiresPostProcess()){RunGuardedPostProcess(file);}}
// RunGuardedPostProcess runs RunCreateStep only for a file that is not checked out and logs
// instead of throwing on error. Its finally block restores resultCode, resultMessage and
// resultDetail and resets the file status, so the reported result stays the one set before the
// call.
return true;}private void RunGuardedPostProcess(DocumentFile file)
{int savedCode=resultCode;string savedMessage=resultMessage;string savedDetail=resultDetail;try{if(!file.IsCheckedOut())
{RunCreateStep(file);}}catch(System.Exception
ex){Logging.ExportLogger.GetInstance().WriteToLog(Strings.UploadLogSource(),Strings.PostProcessLogContext(),new object[]{Strings.CreateStepLogDetail(),
ex.Message});}finally{resultCode=savedCode;resultMessage=savedMessage;resultDetail=
savedDetail;file.ResetStatus();}}private bool ShouldAbortOnWarnings
{get{return !
ExportConfig.Metadata.DoesContinueWithWarnings&&hasWarnings;}}private bool MigratesPermissions{get{return
!(ExportConfig.PermissionSettings.option==Pelvera.XPlica.Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate);}}
/// <summary>
/// Stream overload. FinishItemExport and then TryPrepareFile must both return true; otherwise
/// isListRuleActive is set and nothing is written here. A successful rename, with overwrite always
/// true, releases the old file and switches file, fileUrl and targetUrl to the renamed one. An
/// exception gives code -7 with its message as detail. The finally block always advances progress
/// and writes one result.
/// </summary>
private void UploadFile(DocumentFile file,string targetPath,double progressStep, System.IO.Stream content)
{if(
FinishItemExport(file,targetPath,progressStep)){if(
TryPrepareFile(file,progressStep))
{try{ProcessUploadResponse(file,content);if((object)SiteSettings!=null&&
SiteSettings.IsRenameEnabled()){DocumentFile renamedFile=null;bool renamed=
TryRenameFile(file,targetPath,true,out renamedFile);if(renamed&&(object)renamedFile!=null){file.
Release
();fileUrl=
renamedFile.GetUrl();targetUrl=renamedFile.
GetParentFolder
().GetUrl();file=renamedFile;}}}catch(System.Exception
ex){resultCode=-7;resultDetail=
ex.Message;resultMessage=
Strings.UploadFailedMessage();Logging.ExportLogger.GetInstance().WriteToLog(Strings.UploadLogSource(),Strings.UploadLogContext(),
ex.Message);}finally{progress+=progressStep;if(
hasWarnings){if(!warningHeaderWritten&&isListItemActive){warningHeaderWritten=true;WriteWarningHeader();}if(currentListTitle!=string.Empty){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageSeparator();}resultDetail=resultDetail+Strings.ListTitlePrefix()+currentListTitle;RecordListWarning(matchedRow,currentListTitle);}}if(!string.IsNullOrEmpty(rawRuleText)){if(isCacheLoaded){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageTerminator();}resultDetail+=rawRuleText;}else{if(warningDetail!=string.Empty&&!warningDetail.EndsWith(Strings.MessageTerminator())){warningDetail+=Strings.MessageTerminator();}warningDetail+=rawRuleText;}}if(!string.IsNullOrEmpty(sourceLabel)){if(isLegacyMode){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageTerminator();}resultDetail+=sourceLabel;}else{if(warningDetail!=string.Empty&&!warningDetail.EndsWith(Strings.MessageTerminator())){warningDetail+=Strings.MessageTerminator();}warningDetail+=sourceLabel;}}if(!string.IsNullOrEmpty(draftNote)){if(isDraftMode){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageTerminator();}resultDetail+=draftNote;}else{if(warningDetail!=string.Empty&&!warningDetail.EndsWith(Strings.MessageTerminator())){warningDetail+=Strings.MessageTerminator();}warningDetail+=draftNote;}}if(!string.IsNullOrEmpty(approvalComment)){if(isPublishMode){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageTerminator();}resultDetail+=approvalComment;}else{if(warningDetail!=string.Empty&&!warningDetail.EndsWith(Strings.MessageTerminator())){warningDetail+=Strings.MessageTerminator();}warningDetail+=approvalComment;}}if(!
string.IsNullOrEmpty(currentWebUrl)){if(isExtraRuleActive){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageSeparator();}resultDetail+=currentWebUrl;}else{if(warningDetail!=string.Empty&&!warningDetail.EndsWith(Strings.MessageTerminator())){warningDetail+=Strings.MessageTerminator();}warningDetail+=currentWebUrl;}}if(approvalDetail!=""){resultDetail=AppendMessage(resultDetail,Strings.ApprovalDetailPrefix()+approvalDetail);}if(resultCode>0&&resultDetail.Trim()!=string.Empty){
// Before this, each pending note was joined on. The list title (only with hasWarnings) and the web
// URL follow MessageSeparator; the rest follow MessageTerminator, added only when the target is
// non-empty and does not already end with it. Each note goes to resultDetail when its own flag is
// set, else to warningDetail. For example, "A" plus rule text "B" with isCacheLoaded gives "A",
// terminator, "B". A positive code with non-blank detail then gains the with-warnings suffix.
resultMessage+=Strings.WithWarningsSuffix();}WriteResult();UpdateProgress();}}else {isListRuleActive=true;return;}}else {isListRuleActive=true;}}private void UploadFile
(DocumentFile file, string targetPath, double progressStep, bool overwrite, System.Net.HttpWebResponse
response)
{if(
FinishItemExport(file,targetPath,progressStep)){if(
TryPrepareFile(file,progressStep))
{try{ProcessUploadResponse(file,response);if((object)SiteSettings!=null&&
SiteSettings.IsRenameEnabled()){DocumentFile renamedFile=null;bool
renamed=TryRenameFile(file,targetPath,overwrite,out renamedFile);if(renamed&&(object)renamedFile!=null){file.
Release
();fileUrl=
renamedFile.GetUrl();targetUrl=renamedFile.
GetParentFolder
().GetUrl();file=renamedFile;}}}catch(System.Exception
ex){resultCode=-7;resultDetail=
ex.Message;resultMessage=
Strings.UploadFailedMessage();Logging.ExportLogger.GetInstance().WriteToLog(Strings.UploadLogSource(),Strings.UploadLogContext(),
ex.Message);}finally{progress+=progressStep;if(
hasWarnings){if(!warningHeaderWritten&&isListItemActive){warningHeaderWritten=true;WriteWarningHeader();}if(currentListTitle!=string.Empty){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageSeparator();}resultDetail=resultDetail+Strings.ListTitlePrefix()+currentListTitle;RecordListWarning(matchedRow,currentListTitle);}}if(!string.IsNullOrEmpty(rawRuleText)){if(isCacheLoaded){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageTerminator();}resultDetail+=rawRuleText;}else{if(warningDetail!=string.Empty&&!warningDetail.EndsWith(Strings.MessageTerminator())){warningDetail+=Strings.MessageTerminator();}warningDetail+=rawRuleText;}}if(!string.IsNullOrEmpty(sourceLabel)){if(isLegacyMode){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageTerminator();}resultDetail+=sourceLabel;}else{if(warningDetail!=string.Empty&&!warningDetail.EndsWith(Strings.MessageTerminator())){warningDetail+=Strings.MessageTerminator();}warningDetail+=sourceLabel;}}if(!string.IsNullOrEmpty(draftNote)){if(isDraftMode){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageTerminator();}resultDetail+=draftNote;}else{if(warningDetail!=string.Empty&&!warningDetail.EndsWith(Strings.MessageTerminator())){warningDetail+=Strings.MessageTerminator();}warningDetail+=draftNote;}}if(!string.IsNullOrEmpty(approvalComment)){if(isPublishMode){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageTerminator();}resultDetail+=approvalComment;}else{if(warningDetail!=string.Empty&&!warningDetail.EndsWith(Strings.MessageTerminator())){warningDetail+=Strings.MessageTerminator();}warningDetail+=approvalComment;}}if(!
string.IsNullOrEmpty(currentWebUrl)){if(isExtraRuleActive){if(resultDetail!=string.Empty&&!resultDetail.EndsWith(Strings.MessageTerminator())){resultDetail+=Strings.MessageSeparator();}resultDetail+=currentWebUrl;}else{if(warningDetail!=string.Empty&&!warningDetail.EndsWith(Strings.MessageTerminator())){warningDetail+=Strings.MessageTerminator();}warningDetail+=currentWebUrl;}}if(approvalDetail!=""){resultDetail=AppendMessage(resultDetail,Strings.ApprovalDetailPrefix()+approvalDetail);}if(resultCode>0&&resultDetail.Trim()!=string.Empty){
// The response overload mirrors the stream one, but passes its overwrite flag to TryRenameFile and
// sets nothing when TryPrepareFile returns false. ProcessUploadResponse stops with -10 and no
// upload when warnings must abort. A name with the metadata-excluded suffix, or a failed
// ApplyFileMetadata, clears isNew before Upload. For list template 117 it can record parent folder
// names, each once.
resultMessage+=Strings.WithWarningsSuffix();}WriteResult();UpdateProgress();}}}else {isListRuleActive=true;}}private bool ProcessUploadResponse(DocumentFile
file, System.Net.HttpWebResponse response)
{bool succeeded =false;bool
preserve=false;try{if(
ShouldAbortOnWarnings){isListRuleActive=true;resultCode=-10;resultMessage=Strings.AbortedOnWarningsMessage();}else
{try{try{bool isNew=!file.Exists();if
(!file.GetName().EndsWith(Strings.MetadataExcludedSuffix(),System.StringComparison.InvariantCultureIgnoreCase))
{isNew=!ApplyFileMetadata(file)?false:isNew;}else{isNew=false;}file.ResetStatus();if(file.Exists()&&
SiteSettings.RequiresPostProcess()){defaultApprovalState=file.
GetVersion().ToString();RunGuardedPostProcess(file);}targetName=
file.GetName();try{bool useDefaultTemplate=false;if((int)SiteSettings.GetContext().GetVersion().GetServerVersion()>=2&&
!file.
GetFileName().EndsWith(Strings.ExcludedFileSuffix(),System.StringComparison.InvariantCultureIgnoreCase)&&!file.
GetFileName().EndsWith(Strings.OtherExcludedFileSuffix(),System.StringComparison.InvariantCultureIgnoreCase)){if(ViewUpdater==null||
!ViewUpdater.IsBusy&&!ViewUpdater.IsUpdating){
// Metadata is set only for server version 2 or above, for names without the two excluded suffixes,
// and when no ViewUpdater is busy or updating; otherwise preserve stays false. Dates prefer the
// UTC value and fall back to a set local value, with the date kind marked to match. Author and
// editor take the mapped names unless they are the unknown or system account. Otherwise a login is
// resolved from the Office365 current user or defaultUserLogin. Errors are logged and the upload
// still runs.
preserve=preserveVersions;try{if(
string.IsNullOrEmpty(ExportConfig.Lookup.ColumnMappingTemplate)==false&&string.Equals(ExportConfig.Lookup.ColumnMappingTemplate,Strings.DefaultMappingTemplate(),System.StringComparison.InvariantCultureIgnoreCase)){useDefaultTemplate=true;}if((object)ColumnMappingTemplate!=null
&&ColumnMappingTemplate.MetadataSettings.FileContentApprovalStatus
!=Pelvera.XPlica.ContentApprovalStatusOptions.DontApproveFiles&&SiteSettings.
IsContentApprovalEnabled()){file.
SetProperty(Strings.ApprovalStatusField(),approvalStatus.ToString());file.
SetProperty(Strings.ApprovalCommentField(),approvalAuthor);}if((object)ColumnMappingTemplate!=null&&
ColumnMappingTemplate.MetadataSettings.ImportFileCreatedDate)
{if(
itemCreatedUtc.CompareTo(DateTime.MinValue)==0){if(itemCreated.CompareTo(DateTime.MinValue)>0){file.
SetProperty(Strings.CreatedField(),itemCreated.ToString());file.SetDateKind(Strings.CreatedField(),DateTimeKind.Local);}}else
{file.
SetProperty(Strings.CreatedField
(),itemCreatedUtc.ToString());file.SetDateKind(Strings.CreatedField(),DateTimeKind.Utc);}}if((object)ColumnMappingTemplate!=null&&
ColumnMappingTemplate.MetadataSettings.ImportFileModifiedDate)
{if(
itemModifiedUtc.CompareTo(DateTime.MinValue)==0){if(itemModified.CompareTo(DateTime.MinValue)>0){file.
SetProperty(Strings.ModifiedField(),itemModified.ToString());file.SetDateKind(Strings.ModifiedField(),DateTimeKind.Local);}}else
{file.
SetProperty(Strings.ModifiedField
(),itemModifiedUtc.ToString());file.SetDateKind(Strings.ModifiedField(),DateTimeKind.Utc);}}if((object)ColumnMappingTemplate!=null&&
ColumnMappingTemplate.MetadataSettings.ImportFileCreatedBy &&
defaultWebTitle!=Strings.UnknownUserName()&&defaultWebTitle!=Strings.SystemAccountName())
{file.
SetProperty(Strings.AuthorField
(),defaultWebTitle);}else
{string createdByName=string.Empty;string
createdByLogin=string.Empty;if(
ExportConfig.DestinationSite.Provider==Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Office365)
{createdByLogin=SiteSettings.GetContext().RequestManager.GetCurrentUser();}else{createdByLogin=
defaultUserLogin;}string
createdByValue=SiteSettings.GetContext().ResolveUser(createdByLogin,Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserLoginName,ref
createdByName);file.
SetProperty(Strings.AuthorField
(),createdByValue);}if((object)ColumnMappingTemplate!=null&&
ColumnMappingTemplate.MetadataSettings.ImportFileModifiedBy &&
defaultListTitle!=Strings.UnknownUserName()&&defaultListTitle!=Strings.SystemAccountName())
{file.
SetProperty(Strings.EditorField
(),defaultListTitle);}else
{string modifiedByName=string.Empty;string
modifiedByLogin=string.Empty;if(
ExportConfig.DestinationSite.Provider==Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Office365)
{modifiedByLogin=SiteSettings.GetContext().RequestManager.GetCurrentUser();}else{modifiedByLogin=
defaultUserLogin;}string
modifiedByValue=SiteSettings.GetContext().ResolveUser(modifiedByLogin,Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserLoginName,ref
modifiedByName);file.
SetProperty(Strings.EditorField
(),modifiedByValue);}}catch(System.Exception
metadataEx){Logging.ExportLogger.GetInstance().WriteToLog(Strings.MetadataLogSource(),Strings.MetadataLogContext(),new object[]{Strings.MetadataLogDetail(),metadataEx.Message});}}}succeeded=
file.Upload(response,itemStatus,Convert.ToString(versionLabel),preserve,useDefaultTemplate,isNew);}catch(System.Exception
uploadEx){resultDetail=
uploadEx.Message;Logging.ExportLogger.GetInstance().WriteToLog(Strings.TransferLogSource(),Strings.ResponseLogContext(),uploadEx.Message);}file.ResetStatus();defaultApprovalState=file.
GetVersion().ToString();if(
tracksParentFolders&&SiteSettings.GetListTemplate()==117&&!processedFolders.Contains(file.
GetParentFolder().GetName())){processedFolders.Add(file.
GetParentFolder().GetName());}if(!succeeded)
{isListRuleActive=true;resultCode=-1;resultMessage=Strings.UploadFailedMessage();}else
{switch(resultCode){case 1:exportedSize+=itemSize;if(isDateRuleActive)
{newVersionCount++;}else{createdCount++;}break;case 3:
exportedSize+=itemSize;overwrittenCount++;break;}if(
succeeded){succeeded=ProcessItemEvents(file);}defaultApprovalState=file.GetVersion().ToString();targetName=file.
GetName();try{if(file.IsCheckedOut()){string savedDetail=
resultDetail;bool checkInFailed=!RunCheckInStep(
file);resultDetail=savedDetail;file.ResetStatus();if(checkInFailed){isListRuleActive=true;resultDetail=
AppendMessage(resultDetail,Strings.CheckInWarningMessage());}}}catch(System.Exception
checkInEx){resultDetail=checkInEx.Message;Logging.ExportLogger.GetInstance().WriteToLog(Strings.ResponseLogSource(),Strings.ResponseLogContext(),new
object[]{Strings.CheckInLogDetail(),checkInEx.Message});}}}catch(System.Exception processEx){succeeded=false;resultCode=-7;resultDetail=processEx.Message;resultMessage
=Strings.UploadFailedMessage();Logging.ExportLogger.GetInstance().WriteToLog(Strings.ResponseLogSource(),Strings.ProcessLogContext(),processEx.Message);}}
finally{file.ResetStatus();defaultApprovalState=file.GetVersion().ToString();targetUrl=file.
GetParentFolder().GetUrl();}}}catch(System.Exception ex){succeeded=false;Logging.ExportLogger.GetInstance().WriteToLog(Strings.ResponseLogSource(),Strings.ResponseLogContext(),ex.Message);}
// After a successful Upload, code 1 adds itemSize and counts a new version (with isDateRuleActive)
// or a creation, code 3 counts an overwrite, and a suppressed 0 counts nothing. A failed check-in
// afterwards only adds a warning, so the value from ProcessItemEvents stands. Any caught process
// or outer exception returns false.
return succeeded;}}
}
