// Constants and flags of TaskRunnerCore that its partial files read by simple name and that no file of the first commit
// declares. The constants' texts are not in the first commit: each holds its own name (the placeholder rule of BUILD.md).
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private const string ConstLogVariable = nameof(ConstLogVariable);
        private const string CONSTSystemUserMapping = nameof(CONSTSystemUserMapping);
        private const string ElligibilityForExport = nameof(ElligibilityForExport);
        private const string ErrorLogTitle = nameof(ErrorLogTitle);
        private const string EXP_PRCS_LOG_USRMAPVLD = nameof(EXP_PRCS_LOG_USRMAPVLD);
        private const string EXP_PRCS_LOG_USRMAPVLD_CATDEBUG = nameof(EXP_PRCS_LOG_USRMAPVLD_CATDEBUG);
        private const string EXPORT_PROCESS_COLUMN_NOT_FOUND_CONST1 = nameof(EXPORT_PROCESS_COLUMN_NOT_FOUND_CONST1);
        private const string EXPORT_PROCESS_COLUMN_NOT_FOUND_CONST2 = nameof(EXPORT_PROCESS_COLUMN_NOT_FOUND_CONST2);
        private const string EXPORT_PROCESS_COLUMNNAME_INFO = nameof(EXPORT_PROCESS_COLUMNNAME_INFO);
        private const string EXPORT_PROCESS_DEFAULT_CONST = nameof(EXPORT_PROCESS_DEFAULT_CONST);
        private const string EXPORT_PROCESS_INFO_ACCOUNTNAME = nameof(EXPORT_PROCESS_INFO_ACCOUNTNAME);
        private const string EXPORT_PROCESS_INFO_DISPLAYNAME = nameof(EXPORT_PROCESS_INFO_DISPLAYNAME);
        private const string EXPORT_PROCESS_INFO_ID = nameof(EXPORT_PROCESS_INFO_ID);
        private const string EXPORT_PROCESS_INFO_USERNAME = nameof(EXPORT_PROCESS_INFO_USERNAME);
        private const string EXPORT_PROCESS_METADATA_COLUMN_NOT_FOUND_CONST = nameof(EXPORT_PROCESS_METADATA_COLUMN_NOT_FOUND_CONST);
        private const string EXPORT_PROCESS_NONE_CONST = nameof(EXPORT_PROCESS_NONE_CONST);
        private const string EXPORT_PROCESS_NOTMAPPED_CONST = nameof(EXPORT_PROCESS_NOTMAPPED_CONST);
        private const string EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED = nameof(EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED);
        private const string EXPORT_PROCESS_RESOLVING_PERSONALMAIL = nameof(EXPORT_PROCESS_RESOLVING_PERSONALMAIL);
        private const string EXPORT_PROCESS_SYSTEM_USER_ERROR_INFO = nameof(EXPORT_PROCESS_SYSTEM_USER_ERROR_INFO);
        private const string EXPORT_PROCESS_USERNAME_INFO = nameof(EXPORT_PROCESS_USERNAME_INFO);
        private const string EXPORT_PROCESS_USING_SITE_COLLECTION_ADMIN_INFO = nameof(EXPORT_PROCESS_USING_SITE_COLLECTION_ADMIN_INFO);
        private const string EXPORT_PROCESS_USING_SITE_COLLECTION_ADMIN_MODIFIEDBY_INFO = nameof(EXPORT_PROCESS_USING_SITE_COLLECTION_ADMIN_MODIFIEDBY_INFO);
        private const string EXPORT_PROCESS_UTILITY_ACCOUNTDETAILS = nameof(EXPORT_PROCESS_UTILITY_ACCOUNTDETAILS);
        private const string EXPORT_PROCESS_UTILITY_ACCOUNTLOGIN = nameof(EXPORT_PROCESS_UTILITY_ACCOUNTLOGIN);
        private const string EXPORT_PROCESS_UTILITY_ADMIN = nameof(EXPORT_PROCESS_UTILITY_ADMIN);
        private const string EXPORT_PROCESS_UTILITY_ID = nameof(EXPORT_PROCESS_UTILITY_ID);
        private const string EXPORT_PROCESS_UTILITY_LOCALPART = nameof(EXPORT_PROCESS_UTILITY_LOCALPART);
        private const string EXPORT_PROCESS_UTILITY_MAIL = nameof(EXPORT_PROCESS_UTILITY_MAIL);
        private const string EXPORT_PROCESS_UTILITY_NAME = nameof(EXPORT_PROCESS_UTILITY_NAME);
        private const string FileRedoErrorMessage = nameof(FileRedoErrorMessage);
        private const string FileStreamEmptyMessage = nameof(FileStreamEmptyMessage);
        private const string FileStreamExceptionMessage = nameof(FileStreamExceptionMessage);
        private const string FileStreamInFallBackMessage = nameof(FileStreamInFallBackMessage);
        private const string FileWebpartPassErrorMessage = nameof(FileWebpartPassErrorMessage);
        private const string IgnoreMajorVersionErrorMessage = nameof(IgnoreMajorVersionErrorMessage);
        private const string INFO = nameof(INFO);
        private const string INFO_ACTION_STRING = nameof(INFO_ACTION_STRING);
        private const string INPUT = nameof(INPUT);
        private const string LastMonth = nameof(LastMonth);
        private const string LastNDays = nameof(LastNDays);
        private const string LastOneWeek = nameof(LastOneWeek);
        private const string LastTwoWeek = nameof(LastTwoWeek);
        private const string LastWeek = nameof(LastWeek);
        private const string ListItemAttachmentExceptionMessage = nameof(ListItemAttachmentExceptionMessage);
        private const string MetadataCustomizationErrorMessage = nameof(MetadataCustomizationErrorMessage);
        private const string NoCheckInMessage = nameof(NoCheckInMessage);
        private const string STR_ErrorLogEvent_Label = nameof(STR_ErrorLogEvent_Label);
        private const string STR_FileTask_Label = nameof(STR_FileTask_Label);
        private const string STR_FileTaskReimport_Label = nameof(STR_FileTaskReimport_Label);
        private const string STR_ListTask_Label = nameof(STR_ListTask_Label);
        private const string STR_ListTaskReimport_Label = nameof(STR_ListTaskReimport_Label);
        private const string STR_Reimport_Label = nameof(STR_Reimport_Label);
        private const string STR_TaskTypeFilesToUserProfiles_Label = nameof(STR_TaskTypeFilesToUserProfiles_Label);
        private const string ThisMonth = nameof(ThisMonth);
        private const string Today = nameof(Today);
        private const string UnknownExceptionMessage = nameof(UnknownExceptionMessage);
        private const string WebpartPassErrorMessage = nameof(WebpartPassErrorMessage);
        private const string X64MetadataLinksErrorMessage = nameof(X64MetadataLinksErrorMessage);
        private const string Yesterday = nameof(Yesterday);

        private bool isDataTableConditionCheckNeeded;
        private bool isWebLevelMigration;
    }
}
