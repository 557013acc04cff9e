// String tables of the importer that the runner TaskRunner names by their namespaces (CommonLibrary.Text,
// ApplicationStringConstants, ExceptionMessages, Resources, Properties.Resources, Pelvera.DMS.Resources) and no file of the first commit
// holds. Their texts are not in the first commit: each member is a placeholder that holds its own name (BUILD.md).
namespace Pelvera.Dockit.CommonLibrary
{
    public static partial class Text
    {
        public const string DEBUG_LOG_CAPTION = nameof(DEBUG_LOG_CAPTION);
        public const string DETECTING_MACHINES_IN_NETWORK = nameof(DETECTING_MACHINES_IN_NETWORK);
        public const string DOMAINS = nameof(DOMAINS);
        public const string ERROR_LOG_CAPTION = nameof(ERROR_LOG_CAPTION);
        public const string ERROR_LOG_CATEGORY = nameof(ERROR_LOG_CATEGORY);
        public const string EVALUATION = nameof(EVALUATION);
        public const string EXTENSION_IEGT = nameof(EXTENSION_IEGT);
        public const string HAS_BEEN_DELETED = nameof(HAS_BEEN_DELETED);
        public const string INITIALISATION = nameof(INITIALISATION);
        public const string PERMISSION_TEMPLATE_NAME_GRID = nameof(PERMISSION_TEMPLATE_NAME_GRID);
        public const string SHAREPOINT_PERMISSIONS_TO_XPLICA = nameof(SHAREPOINT_PERMISSIONS_TO_XPLICA);
        public const string TASK_RESULT_UC = nameof(TASK_RESULT_UC);
        public const string TEMPLATE_NAME_GRID = nameof(TEMPLATE_NAME_GRID);
        public const string USERS = nameof(USERS);
        public const string USERS_AND_DOMAINS = nameof(USERS_AND_DOMAINS);
        public const string XPLICA_HISTORY_TO_SHAREPOINT = nameof(XPLICA_HISTORY_TO_SHAREPOINT);
    }
}
namespace Pelvera.Dockit.Importing
{
    /// <summary>The runner's exception texts (TaskRunner.ImportProcess names the table ex).</summary>
    public static class ExceptionMessages
    {
        public const string FolderCreationFailedErrorMessage = nameof(FolderCreationFailedErrorMessage);
        public const string TaskProceedExistsErrorMessage = nameof(TaskProceedExistsErrorMessage);
    }
    public static partial class ApplicationStringConstants
    {
        public const string AfterItemProcess = nameof(AfterItemProcess);
        // The separator of a source path's folders (TaskRunner.ImportProcess takes a file's name after it): the host file
        // system's, a backslash on Windows.
        public static readonly string BackSlash = System.IO.Path.DirectorySeparatorChar.ToString();
        public const string BeforeItemProcess = nameof(BeforeItemProcess);
        public const string CaptureDocumentSetVersionFailed = nameof(CaptureDocumentSetVersionFailed);
        public const string CreatingFolderLevelFailed = nameof(CreatingFolderLevelFailed);
        public const string DirectoryInformationFailed = nameof(DirectoryInformationFailed);
        public const string DocumentFullUrlCreationFailed = nameof(DocumentFullUrlCreationFailed);
        public const string DoesNotExistFRValidation = nameof(DoesNotExistFRValidation);
        public const string EmptySourceFolderCreationFailed = nameof(EmptySourceFolderCreationFailed);
        public const string EnableLongPath = nameof(EnableLongPath);
        public const string FileImportFailed = nameof(FileImportFailed);
        public const string FileImportFromEFSToSPOFailed = nameof(FileImportFromEFSToSPOFailed);
        public const string FileImportLogCategory = nameof(FileImportLogCategory);
        public const string FileImportLogSource = nameof(FileImportLogSource);
        public const string FileSystemObjectInformationFailed = nameof(FileSystemObjectInformationFailed);
        public const string FolderCreationFailed = nameof(FolderCreationFailed);
        public const string FolderImportFailed = nameof(FolderImportFailed);
        public const string FolderProceedFailed = nameof(FolderProceedFailed);
        public const string FolderUploadFailed = nameof(FolderUploadFailed);
        public const string FolderValidationFailed = nameof(FolderValidationFailed);
        public const string ItemCreationFailed = nameof(ItemCreationFailed);
        public const string ItemProcessLogSource = nameof(ItemProcessLogSource);
        public const string ItemValidationFailed = nameof(ItemValidationFailed);
        public const string LongDateTimeFormat = nameof(LongDateTimeFormat);
        public const string NewDocumentNameDuplicated = nameof(NewDocumentNameDuplicated);
        public const string NewDocumentRperesentativePath = nameof(NewDocumentRperesentativePath);
        public const string ProceedFailed = nameof(ProceedFailed);
        public const string ReImportFilesFailed = nameof(ReImportFilesFailed);
        public const string SetUploadLimitFailed = nameof(SetUploadLimitFailed);
        public const string SourceValidationFailed = nameof(SourceValidationFailed);
        public const string SubFileProcessFailed = nameof(SubFileProcessFailed);
        public const string SubFileTraversalIncompleted = nameof(SubFileTraversalIncompleted);
        public const string SubFolderProcessFailed = nameof(SubFolderProcessFailed);
        public const string SubFolderTraversalIncompleted = nameof(SubFolderTraversalIncompleted);
        public const string SystemFile = nameof(SystemFile);
        public const string SystemFolder = nameof(SystemFolder);
        public const string UploadFolderNameFailed = nameof(UploadFolderNameFailed);
        public const string UploadFullNameFailed = nameof(UploadFullNameFailed);
        public const string UploadNameFailed = nameof(UploadNameFailed);
    }
    public static partial class Resources
    {
        public const string AccessDeniedString = nameof(AccessDeniedString);
        public const string AdminRightsLog = nameof(AdminRightsLog);
        public const string ApproveString = nameof(ApproveString);
        public const string AssignPermissionsErrorMessage = nameof(AssignPermissionsErrorMessage);
        public const string AtTheRate = nameof(AtTheRate);
        public const string CheckPermissionLevel = nameof(CheckPermissionLevel);
        public const string CloseCurly = nameof(CloseCurly);
        public const string ColumnRefTo = nameof(ColumnRefTo);
        public const string ContentApprovalStatusCheckErrorMessage = nameof(ContentApprovalStatusCheckErrorMessage);
        public const string CrossMark = nameof(CrossMark);
        public const string DestinationSharepointLicensingFault = nameof(DestinationSharepointLicensingFault);
        public const string DestinationUserOrGroupLog = nameof(DestinationUserOrGroupLog);
        public const string DoesNotExistFor = nameof(DoesNotExistFor);
        public const string DoesUserHavePermission = nameof(DoesUserHavePermission);
        public const string DoubleBackSlash = nameof(DoubleBackSlash);
        public const string ErrorWhilePermission = nameof(ErrorWhilePermission);
        public const string ExistUserOrGroup = nameof(ExistUserOrGroup);
        public const string ExportNotAllowed = nameof(ExportNotAllowed);
        public const string FileCheckInSkippedBy = nameof(FileCheckInSkippedBy);
        public const string FileContentApprovalDisabledMessage = nameof(FileContentApprovalDisabledMessage);
        public const string FileContentApprovalDisablingMessage = nameof(FileContentApprovalDisablingMessage);
        public const string FileContentApprovalStoppedMessage = nameof(FileContentApprovalStoppedMessage);
        public const string FileContentApprovalStoppingMessage = nameof(FileContentApprovalStoppingMessage);
        public const string FileContentDisabledMessage = nameof(FileContentDisabledMessage);
        public const string FileContentStoppedMessage = nameof(FileContentStoppedMessage);
        public const string FileCreatedByString = nameof(FileCreatedByString);
        public const string FileCreationString = nameof(FileCreationString);
        public const string FileFailed = nameof(FileFailed);
        public const string FileModificationString = nameof(FileModificationString);
        public const string FileModifiedByString = nameof(FileModifiedByString);
        public const string FileReImported = nameof(FileReImported);
        public const string FileSystemRightsApprove = nameof(FileSystemRightsApprove);
        public const string FolderAccessDeniedErrorMessage = nameof(FolderAccessDeniedErrorMessage);
        public static string GetResource(params object[] args) { return nameof(GetResource); }
        public const string InSystemKeyword = nameof(InSystemKeyword);
        public const string IsSiteAdministrator = nameof(IsSiteAdministrator);
        public const string IsValidUserOrGroup = nameof(IsValidUserOrGroup);
        public const string LogFolderName = nameof(LogFolderName);
        public const string Logextension = nameof(Logextension);
        public const string LoginName = nameof(LoginName);
        public const string MappedValueString = nameof(MappedValueString);
        public const string MetadataSkipKeyAuthor = nameof(MetadataSkipKeyAuthor);
        public const string MetadataSkipKeyLibraryDisposition = nameof(MetadataSkipKeyLibraryDisposition);
        public const string Migrating = nameof(Migrating);
        public const string MoveFiles = nameof(MoveFiles);
        public const string MovefilesErrorLogGroup = nameof(MovefilesErrorLogGroup);
        public const string NOTEXIST = nameof(NOTEXIST);
        public const string NTFSAsVersionErrorMessage = nameof(NTFSAsVersionErrorMessage);
        public const string Name = nameof(Name);
        public const string NoFullAccessToFileErrorMessage = nameof(NoFullAccessToFileErrorMessage);
        public const string NorightsString = nameof(NorightsString);
        public const string ObjectString = nameof(ObjectString);
        public const string OpenCurly = nameof(OpenCurly);
        public const string PermissionCheck = nameof(PermissionCheck);
        public const string PermissionLevelString = nameof(PermissionLevelString);
        public const string PermissionsErrorLog = nameof(PermissionsErrorLog);
        public const string PermissionsMappingErrorMessage = nameof(PermissionsMappingErrorMessage);
        public const string PermissionsString = nameof(PermissionsString);
        public const string ProcessMsg2 = nameof(ProcessMsg2);
        public const string RoleAssignmentsForItems = nameof(RoleAssignmentsForItems);
        public const string ServerNotContainString = nameof(ServerNotContainString);
        public const string ServiceDisabledFolderMessage = nameof(ServiceDisabledFolderMessage);
        public const string ServiceDisabledMessage = nameof(ServiceDisabledMessage);
        public const string ServiceStoppedMessage = nameof(ServiceStoppedMessage);
        public const string SharedFolderString = nameof(SharedFolderString);
        public const string SkipFolderMessage = nameof(SkipFolderMessage);
        public const string SystemDataCheckServiceErrorMessage = nameof(SystemDataCheckServiceErrorMessage);
        public const string SystemDefaultOption = nameof(SystemDefaultOption);
        public const string SystemNotFoundString = nameof(SystemNotFoundString);
        public const string SystemUserCheckServiceErrorMessage = nameof(SystemUserCheckServiceErrorMessage);
        public const string TagName = nameof(TagName);
        public const string TaskRunnerErrorLogGroup = nameof(TaskRunnerErrorLogGroup);
        public const string UNKNOWNERROR = nameof(UNKNOWNERROR);
        public const string UserGroupExist = nameof(UserGroupExist);
        public const string UserLog = nameof(UserLog);
        public const string UserMappingDomainNoRights = nameof(UserMappingDomainNoRights);
        public const string UserMappingDomainNotFound = nameof(UserMappingDomainNotFound);
        public const string UserMappingNoRights = nameof(UserMappingNoRights);
        public const string UserMappingNotFound = nameof(UserMappingNotFound);
        public const string UserNotHavePermission = nameof(UserNotHavePermission);
        public const string UserNotHavePermission2 = nameof(UserNotHavePermission2);
        public const string UserOrGroupLog = nameof(UserOrGroupLog);
    }
}
namespace Pelvera.DMS.Controls
{
    public static partial class UpdateConstants
    {
    }
}
namespace Pelvera.Dockit.Importing.Properties
{
    public static partial class Resources
    {
        public const string AlternateMetadataOtherException = nameof(AlternateMetadataOtherException);
        public const string AssignDefaultMetadata = nameof(AssignDefaultMetadata);
        public const string AssignFilePropertyMethod = nameof(AssignFilePropertyMethod);
        public const string AssignValuesException = nameof(AssignValuesException);
        public const string ColumnAssignMetadataOtherException = nameof(ColumnAssignMetadataOtherException);
        public const string ColumnAssignMetadataUnableAssignValue = nameof(ColumnAssignMetadataUnableAssignValue);
        public const string ColumnNotMapped = nameof(ColumnNotMapped);
        public const string DomainSeperator = nameof(DomainSeperator);
        public const string EmailSeperator = nameof(EmailSeperator);
        public const string ExternalMetadataValueOtherExMessage = nameof(ExternalMetadataValueOtherExMessage);
        public const string MandatoryColumnException = nameof(MandatoryColumnException);
        public const string MasterMetadataOtherException = nameof(MasterMetadataOtherException);
        public const string UpdateChoiceField = nameof(UpdateChoiceField);
        public const string VirtualVideoXMLBody = nameof(VirtualVideoXMLBody) + " {0} {1}";
        public const string XPlicaProductName = nameof(XPlicaProductName);
    }
}
namespace Pelvera.DMS
{
    public static partial class Resources
    {
        public static class PelveraResMgrLCIDNeutral
        {
            public static string GetString(params object[] args) { return nameof(GetString); }
        }
    }
}
