// String and constant tables that the runner TaskRunner (and ListDetailsCache) name and no file of the first commit
// holds. Their texts are not in the first commit: each member is a placeholder that holds its own name (BUILD.md),
// written as the callers use it (a member called with arguments is a method).
namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public static partial class Constants
    {
        public const string ALTERNATEVALUE = nameof(ALTERNATEVALUE);
        public const string APPLICATIONNAME = nameof(APPLICATIONNAME);
        public const string AccessedDate = nameof(AccessedDate);
        public const string ActivityAttributeIndex = nameof(ActivityAttributeIndex);
        public const string ActivityAttributeOptions = nameof(ActivityAttributeOptions);
        public const string ActivityAttributeSourcePath = nameof(ActivityAttributeSourcePath);
        public const string ActivityFileAccessError = nameof(ActivityFileAccessError);
        public const string ActivityHasNoContentError = nameof(ActivityHasNoContentError);
        public const string ActivityIndex = nameof(ActivityIndex);
        public const string ActivityLogFileName = nameof(ActivityLogFileName);
        public const string ActivityLogNotExists = nameof(ActivityLogNotExists);
        public const string ActivityLogReadError = nameof(ActivityLogReadError);
        public const string ActivityLogReadToEOF = nameof(ActivityLogReadToEOF);
        public const string ActivityParsingError = nameof(ActivityParsingError);
        public const string ActivityPath = nameof(ActivityPath);
        public const string ActivityReadTermination = nameof(ActivityReadTermination);
        public const string ActivityRemarks = nameof(ActivityRemarks);
        public const string ActivityResult = nameof(ActivityResult);
        public const string ActivityResultInfoMessage = nameof(ActivityResultInfoMessage);
        public const string ActivityResultMessage = nameof(ActivityResultMessage);
        public const string ActivityRoothElement = nameof(ActivityRoothElement);
        public const string AllFilesAndFolder = nameof(AllFilesAndFolder);
        public const string AndLogicalOperator = nameof(AndLogicalOperator);
        public const string ApplicationModule = nameof(ApplicationModule);
        public const string ApprovalApproveTypeColumn = nameof(ApprovalApproveTypeColumn);
        public const string ApprovalCommentColumn = nameof(ApprovalCommentColumn);
        public const string ApprovalLevelColumn = nameof(ApprovalLevelColumn);
        public const string ApprovalRejectTypeColumn = nameof(ApprovalRejectTypeColumn);
        public const string ApprovalStatusColumn = nameof(ApprovalStatusColumn);
        public const string ApproveMajorVersionColumn = nameof(ApproveMajorVersionColumn);
        public const string AtRate = nameof(AtRate);
        public const string COLUMNCOULDNOTBEFOUND = nameof(COLUMNCOULDNOTBEFOUND);
        public const string COLUMNUSED = nameof(COLUMNUSED);
        public const string CREATELOGINNAMEUNAVAILABLEINEVENTMAPPING = nameof(CREATELOGINNAMEUNAVAILABLEINEVENTMAPPING);
        public const string CamlChangedCondition = nameof(CamlChangedCondition);
        public const string CamlChangedOnEqualStart = nameof(CamlChangedOnEqualStart);
        public const string CamlChangedOnGeqSecondCond = nameof(CamlChangedOnGeqSecondCond);
        public const string CamlChangedOnGeqStart = nameof(CamlChangedOnGeqStart);
        public const string CamlChangedOnLeqEnd = nameof(CamlChangedOnLeqEnd);
        public const string CamlChangedOnLeqEnd2 = nameof(CamlChangedOnLeqEnd2);
        public const string ChangedModifiedOnLastImport = nameof(ChangedModifiedOnLastImport);
        public const string ChangedModifiedOnLastModifiedDate = nameof(ChangedModifiedOnLastModifiedDate);
        public const string ChangedOn = nameof(ChangedOn);
        public const string ChangedOnLastImport = nameof(ChangedOnLastImport);
        public const string ChangedOnLastModifiedDate = nameof(ChangedOnLastModifiedDate);
        public const string ChangedOnLastMonth = nameof(ChangedOnLastMonth);
        public const string ChangedOnLastWeek = nameof(ChangedOnLastWeek);
        public const string ChangedOnNowDays = nameof(ChangedOnNowDays);
        public const string ChangedOnThisMonth = nameof(ChangedOnThisMonth);
        public const string ChangedOnThisWeek = nameof(ChangedOnThisWeek);
        public const string ChangedOnToday = nameof(ChangedOnToday);
        public const string ChangedOnTwoWeeks = nameof(ChangedOnTwoWeeks);
        public const string ChangedOnYesterDay = nameof(ChangedOnYesterDay);
        public const string CheckOutUserIdMetadataHighlight = nameof(CheckOutUserIdMetadataHighlight);
        public const string CheckinCommentColumn = nameof(CheckinCommentColumn);
        public const string CheckinTypeColumn = nameof(CheckinTypeColumn);
        public const string CheckoutCommentColumn = nameof(CheckoutCommentColumn);
        public const string CheckoutStatusColumn = nameof(CheckoutStatusColumn);
        public const string CheckoutUserColumn = nameof(CheckoutUserColumn);
        public const string ColumnActivityRowID = nameof(ColumnActivityRowID);
        public const string ColumnCreationDate = nameof(ColumnCreationDate);
        public const string ColumnIsEntryProcessed = nameof(ColumnIsEntryProcessed);
        public const string ColumnZone = nameof(ColumnZone);
        public const string ConnectionClosed = nameof(ConnectionClosed);
        public const string ConnectionStringFormatTextFile = nameof(ConnectionStringFormatTextFile);
        public const string CreatedDate = nameof(CreatedDate);
        public const string CreatedTopLevelDirectory = nameof(CreatedTopLevelDirectory);
        public const string DEFAULTCREATELOGINNAME = nameof(DEFAULTCREATELOGINNAME);
        public const string DEFAULTMODIFIEDFOLDERCREATEMESSAGE = nameof(DEFAULTMODIFIEDFOLDERCREATEMESSAGE);
        public const string DEFAULTMODIFYLOGINNAME = nameof(DEFAULTMODIFYLOGINNAME);
        public const string DateTimeFormatCAML = nameof(DateTimeFormatCAML);
        public const string DateTimeZone = nameof(DateTimeZone);
        public const string DirectoryCreationSection = nameof(DirectoryCreationSection);
        public const string EmptyString = nameof(EmptyString);
        public const string EnableModerationColumn = nameof(EnableModerationColumn);
        public const string ErrorCloser = nameof(ErrorCloser);
        public const string ErrorFromApplyingMetadaConditionForFile = nameof(ErrorFromApplyingMetadaConditionForFile);
        public const string ErrorFromApplyingMetadataCondition = nameof(ErrorFromApplyingMetadataCondition);
        public const string ErrorFromBuildingQueryFile = nameof(ErrorFromBuildingQueryFile);
        public const string ErrorFromGettingCurrentDayRange = nameof(ErrorFromGettingCurrentDayRange);
        public const string ErrorLastModifiedDateFormat = nameof(ErrorLastModifiedDateFormat);
        public const string ErrorLookingAtCurrentDay = nameof(ErrorLookingAtCurrentDay);
        public const string ErrorLookingAtDateForMonthRange = nameof(ErrorLookingAtDateForMonthRange);
        public const string ErrorLookingAtDateForPreceding14DaysRng = nameof(ErrorLookingAtDateForPreceding14DaysRng);
        public const string ErrorLookingAtDateForPreceding7DaysRng = nameof(ErrorLookingAtDateForPreceding7DaysRng);
        public const string ErrorLookingAtDateForTodayRange = nameof(ErrorLookingAtDateForTodayRange);
        public const string ErrorLookingAtDateForYesterdayRange = nameof(ErrorLookingAtDateForYesterdayRange);
        public const string ErrorLookingAtDayForWeekRange = nameof(ErrorLookingAtDayForWeekRange);
        public const string ErrorSeparator = nameof(ErrorSeparator);
        public const string ExcepWhileGetThisMonthDateRange = nameof(ExcepWhileGetThisMonthDateRange);
        public const string ExistingFolder = nameof(ExistingFolder);
        public const string ExistsWithinDestination = nameof(ExistsWithinDestination);
        public const string FOLDERCREATEDBY = nameof(FOLDERCREATEDBY);
        public const string FOLDERCREATEDON = nameof(FOLDERCREATEDON);
        public const string FOLDERCREATEDONLYID = nameof(FOLDERCREATEDONLYID);
        public const string FOLDERMODIFIEDBY = nameof(FOLDERMODIFIEDBY);
        public const string FOLDERMODIFIEDON = nameof(FOLDERMODIFIEDON);
        public const string FOLDERMODIFIEDONLYID = nameof(FOLDERMODIFIEDONLYID);
        public const string FieldDataTypeUser = nameof(FieldDataTypeUser);
        public const string FieldDataTypeUserMulti = nameof(FieldDataTypeUserMulti);
        public const string FileCreationOperation = nameof(FileCreationOperation);
        public const string FileLoggingError = nameof(FileLoggingError);
        public const string FileOnly = nameof(FileOnly);
        public const string FolderCreationErrorMessage = nameof(FolderCreationErrorMessage);
        public const string FolderCreationOperation = nameof(FolderCreationOperation);
        public const string FolderDeletionError = nameof(FolderDeletionError);
        public const string FolderDeletionMessage = nameof(FolderDeletionMessage);
        public const string FolderLevelColumn = nameof(FolderLevelColumn);
        public const string FolderOnly = nameof(FolderOnly);
        public const string FolderTravarsalTopLevelFilesOnly = nameof(FolderTravarsalTopLevelFilesOnly);
        public const string FolderTraversalAllFilesAndFolders = nameof(FolderTraversalAllFilesAndFolders);
        public const string FolderTraversalFilesOnly = nameof(FolderTraversalFilesOnly);
        public const string FolderTraversalFoldersOnly = nameof(FolderTraversalFoldersOnly);
        public const string FolderTraversalNone = nameof(FolderTraversalNone);
        public const string FullPathColumn = nameof(FullPathColumn);
        public const string HasForbiddenCharacters = nameof(HasForbiddenCharacters);
        public const string HyphenWithPercent = nameof(HyphenWithPercent);
        public const string ImportedDate = nameof(ImportedDate);
        public const string InformationUsingLastModifiedDateForChangedOn = nameof(InformationUsingLastModifiedDateForChangedOn);
        public const string IsCheckedoutByColumn = nameof(IsCheckedoutByColumn);
        public const string IsDraftCapableColumn = nameof(IsDraftCapableColumn);
        public const string IsLockedColumn = nameof(IsLockedColumn);
        public const string IsMinorPublishedColumn = nameof(IsMinorPublishedColumn);
        public const string IsWebDocumentSetColumn = nameof(IsWebDocumentSetColumn);
        public const string KeywordsColumn = nameof(KeywordsColumn);
        public const string LeftParanthesis = nameof(LeftParanthesis);
        public const string LongPathDeleteError = nameof(LongPathDeleteError);
        public const string MODIFIEDBYCOLUMNUSED = nameof(MODIFIEDBYCOLUMNUSED);
        public const string MODIFYLOGINNAMEUNAVAILABLEINEVENTMAPPING = nameof(MODIFYLOGINNAMEUNAVAILABLEINEVENTMAPPING);
        public const string MetadataConditionCloseBrk = nameof(MetadataConditionCloseBrk);
        public const string MetadataConditionOpenBrk = nameof(MetadataConditionOpenBrk);
        public const string MetadataEndCondtion = nameof(MetadataEndCondtion);
        public const string MigrationSection = nameof(MigrationSection);
        public const string ModerationStatusColumn = nameof(ModerationStatusColumn);
        public const string ModifiedDate = nameof(ModifiedDate);
        public const string ModuleName = nameof(ModuleName);
        public const string MoveActivityError = nameof(MoveActivityError);
        public const string MoveActivityLogCreationError = nameof(MoveActivityLogCreationError);
        public const string MoveActivityLogIndexFileName = nameof(MoveActivityLogIndexFileName);
        public const string MoveActivityServerSideError = nameof(MoveActivityServerSideError);
        public const string MoveActivityServerSideWarning = nameof(MoveActivityServerSideWarning);
        public const string MoveActivityWarning = nameof(MoveActivityWarning);
        public const string MoveDirectorySkipped = nameof(MoveDirectorySkipped);
        public const string MoveErrorOccured = nameof(MoveErrorOccured);
        public const string MoveFileErrorMessage = nameof(MoveFileErrorMessage);
        public const string MoveFileErrorMessage2 = nameof(MoveFileErrorMessage2);
        public const string MoveFileSkipped = nameof(MoveFileSkipped);
        public const string MoveFileSkippedWarning = nameof(MoveFileSkippedWarning);
        public const string MoveTimeStampFormat = nameof(MoveTimeStampFormat);
        public const string NA = nameof(NA);
        public const string NameColumn = nameof(NameColumn);
        public const string NoMatchFound = nameof(NoMatchFound);
        public const string NoUserFound = nameof(NoUserFound);
        public const string NotMapped = nameof(NotMapped);
        public const string ORPHANAGEREPORT = nameof(ORPHANAGEREPORT);
        public const string PathColumn = nameof(PathColumn);
        public const string ProcessingMoveDetailsMessage = nameof(ProcessingMoveDetailsMessage);
        public const string ReadAcitvityDetailsQuery = nameof(ReadAcitvityDetailsQuery);
        public const string ResultMessage_DeleteError = nameof(ResultMessage_DeleteError);
        public const string ResultMessage_DeleteFailed = nameof(ResultMessage_DeleteFailed);
        public const string ResultMessage_DeleteSuccess = nameof(ResultMessage_DeleteSuccess);
        public const string ResultMessage_Error = nameof(ResultMessage_Error);
        public const string ResultMessage_FileError = nameof(ResultMessage_FileError);
        public const string ResultMessage_FileErrorNoMessage = nameof(ResultMessage_FileErrorNoMessage);
        public const string ResultMessage_New = nameof(ResultMessage_New);
        public const string RevisionColumn = nameof(RevisionColumn);
        public const string RightParanthesis = nameof(RightParanthesis);
        public const string RightParanthesisWithHyphen = nameof(RightParanthesisWithHyphen);
        public const string SYSTEMDATEIMPORTWARNING = nameof(SYSTEMDATEIMPORTWARNING);
        public const string SYSTEMUSERINMAPPINGNOTFOUND = nameof(SYSTEMUSERINMAPPINGNOTFOUND);
        public const string SYSTEMUSERINMAPPINGUSERINFOLISTNOTAVAILABLE = nameof(SYSTEMUSERINMAPPINGUSERINFOLISTNOTAVAILABLE);
        public const string SYSUSERNOTASSOCIATEDINMAPPING = nameof(SYSUSERNOTASSOCIATEDINMAPPING);
        public const string SemiColon = nameof(SemiColon);
        public const char SemiColonDelimiter = ';';
        public const string SingleQuote = nameof(SingleQuote);
        public const string SourcePathColumn = nameof(SourcePathColumn);
        public const string SubjectColumn = nameof(SubjectColumn);
        public const string SynchronizationSection = nameof(SynchronizationSection);
        public const string TargetModule = nameof(TargetModule);
        public const string TaskTypeOneDriveRemoteImporting = nameof(TaskTypeOneDriveRemoteImporting);
        public const string TaskTypeRemoteImporting = nameof(TaskTypeRemoteImporting);
        public const string TimestampFolderCreationError = nameof(TimestampFolderCreationError);
        public const string TitleColumn = nameof(TitleColumn);
        public const string TopFolder = nameof(TopFolder);
        public const string USERINFOLIST = nameof(USERINFOLIST);
        public const string UiVersionColumn = nameof(UiVersionColumn);
        public const string UnavailableTargetDirectoryError = nameof(UnavailableTargetDirectoryError);
        public const string UnderScore = nameof(UnderScore);
        public const string UniqueIdColumn = nameof(UniqueIdColumn);
        public const string VersionColumn = nameof(VersionColumn);
        public const string VersionLabelColumn = nameof(VersionLabelColumn);
        public const string VersionsCreatedByColumn = nameof(VersionsCreatedByColumn);
        public const string VersionsCreatedDateColumn = nameof(VersionsCreatedDateColumn);
        public const string VersionsExpiredColumn = nameof(VersionsExpiredColumn);
        public const string VersionsModifiedByColumn = nameof(VersionsModifiedByColumn);
        public const string VersionsModifiedDateColumn = nameof(VersionsModifiedDateColumn);
        public const string VhtMovingOperation = nameof(VhtMovingOperation);
    }
    public static partial class Names
    {
        public const string ApprovalStatus = nameof(ApprovalStatus);
        public const string BlankString = nameof(BlankString);
        public const string CheckInTimeShortTag = nameof(CheckInTimeShortTag);
        public const string CheckInTimeTag = nameof(CheckInTimeTag);
        public const string ClosingAngleBracket = nameof(ClosingAngleBracket);
        public const string Comma = nameof(Comma);
        public const string ContentNull = nameof(ContentNull);
        public const string DeleteFileErrorMessage = nameof(DeleteFileErrorMessage);
        public const string Dot = nameof(Dot);
        public const string DoubleFwdSlash = nameof(DoubleFwdSlash);
        public const string ErrorOccuredWhileCheckInFile = nameof(ErrorOccuredWhileCheckInFile);
        public const string ErrorOccuredWhileCheckingInFile = nameof(ErrorOccuredWhileCheckingInFile);
        public const string ErrorOccuredWhileCheckingOutFile = nameof(ErrorOccuredWhileCheckingOutFile);
        public const string ErrorOccuredWhileCheckingOutFileWithoutError = nameof(ErrorOccuredWhileCheckingOutFileWithoutError);
        public const string ErrorOccuredWhileExport = nameof(ErrorOccuredWhileExport);
        public const string ErrorOccuredWhileFecthingFileOwner = nameof(ErrorOccuredWhileFecthingFileOwner);
        public const string ErrorOccuredWhileOverwriteCheckInFile = nameof(ErrorOccuredWhileOverwriteCheckInFile);
        public const string ErrorOccuredWhileOverwriteCheckingInFile = nameof(ErrorOccuredWhileOverwriteCheckingInFile);
        public const string ErrorOccuredWhileParseComment = nameof(ErrorOccuredWhileParseComment);
        public const string ErrorWhileDelete = nameof(ErrorWhileDelete);
        public const string ErrorWhileRename = nameof(ErrorWhileRename);
        public const string ErrorWhileRenamingFile = nameof(ErrorWhileRenamingFile);
        public const string Failure = nameof(Failure);
        public const string FileNameTag = nameof(FileNameTag);
        public const string FileOwnerNotConfigured = nameof(FileOwnerNotConfigured);
        public const string FirstnameCommaLastname = nameof(FirstnameCommaLastname);
        public const string FirstnameCommaNoSpaceLastname = nameof(FirstnameCommaNoSpaceLastname);
        public const string FirstnameDotLastname = nameof(FirstnameDotLastname);
        public const string FirstnameLastname = nameof(FirstnameLastname);
        public const string FirstnameMiddleInitialLastname = nameof(FirstnameMiddleInitialLastname);
        public const string FirstnamePeriodLastname = nameof(FirstnamePeriodLastname);
        public const string Forwardslash = nameof(Forwardslash);
        public const string FwdSlash = nameof(FwdSlash);
        public const string ImportProcess = nameof(ImportProcess);
        public const string ImportProcessData_Error = nameof(ImportProcessData_Error);
        public const string ImportProcessData_File = nameof(ImportProcessData_File);
        public const string ImportProcessData_Space = nameof(ImportProcessData_Space);
        public const string InvalidItemName = nameof(InvalidItemName);
        public const string LastnameCommaFirstname = nameof(LastnameCommaFirstname);
        public const string LastnameCommaFirstnameMiddleInitial = nameof(LastnameCommaFirstnameMiddleInitial);
        public const string LastnameCommaNoSpaceFirstname = nameof(LastnameCommaNoSpaceFirstname);
        public const string LastnameCommaWhitespaceMiddleInitialFirstname = nameof(LastnameCommaWhitespaceMiddleInitialFirstname);
        public const string LastnameDotFirstname = nameof(LastnameDotFirstname);
        public const string LastnameFirstname = nameof(LastnameFirstname);
        public const string LastnameMiddleInitialFirstname = nameof(LastnameMiddleInitialFirstname);
        public const string LastnamePeriodFirstname = nameof(LastnamePeriodFirstname);
        public const string MiddleInitialFirstnameLastname = nameof(MiddleInitialFirstnameLastname);
        public const string MiddleInitialLastnameFirstname = nameof(MiddleInitialLastnameFirstname);
        public const string NT_FSO_FILE_OWNER = nameof(NT_FSO_FILE_OWNER);
        public const string No = nameof(No);
        public const string NotUsed = nameof(NotUsed);
        public const string OpeningAngleBracket = nameof(OpeningAngleBracket);
        public const string OperationCanceled = nameof(OperationCanceled);
        public const string OverwriteCheckInFailover = nameof(OverwriteCheckInFailover);
        public const string ProductName = nameof(ProductName);
        public const string RenameErrorMessage = nameof(RenameErrorMessage);
        public const string SpecialCharOnlyPeriod = nameof(SpecialCharOnlyPeriod);
        public const string String = nameof(String);
        public const string StringDot = nameof(StringDot);
        public const string Success = nameof(Success);
        public const string TaskNameTag = nameof(TaskNameTag);
        public const string UndoCheckOutErrorMessage = nameof(UndoCheckOutErrorMessage);
        public const string UserNameTag = nameof(UserNameTag);
        public const string Whitespace = nameof(Whitespace);
        public const string Yes = nameof(Yes);
    }
    public static partial class ImportConstants
    {
        public const string CheckInFailed = nameof(CheckInFailed);
        public const string CheckInFileWouldFail = nameof(CheckInFileWouldFail);
        public const string CheckedOutFileOverwritten = nameof(CheckedOutFileOverwritten);
        public const string CheckedOutFileSkipped = nameof(CheckedOutFileSkipped);
        public const string CheckedOutFileWouldBeLeft = nameof(CheckedOutFileWouldBeLeft);
        public const string CheckedOutFileWouldBeOverwritten = nameof(CheckedOutFileWouldBeOverwritten);
        public const string CheckedOutFileWouldBeSkipped = nameof(CheckedOutFileWouldBeSkipped);
        public const string ConstantEmpty = nameof(ConstantEmpty);
        public const string DocumentMoved = nameof(DocumentMoved);
        public const string DocumentSetContentTypeId = nameof(DocumentSetContentTypeId);
        public const string DocumentSetWouldBeOverwritten = nameof(DocumentSetWouldBeOverwritten);
        public const string DocumentWouldBeMoved = nameof(DocumentWouldBeMoved);
        public const string ErrorCheckInFile = nameof(ErrorCheckInFile);
        public const string ErrorCheckInFileOnWouldBeExecution = nameof(ErrorCheckInFileOnWouldBeExecution);
        public const string ExistingFileOverwritten = nameof(ExistingFileOverwritten);
        public const string Exists = nameof(Exists);
        public const string FileCheckedOutByOtherUser = nameof(FileCheckedOutByOtherUser);
        public const string FileExistsSkipped = nameof(FileExistsSkipped);
        public const string FolderAlreadyExists = nameof(FolderAlreadyExists);
        public const string FolderExistsSkipped = nameof(FolderExistsSkipped);
        public const string FolderSkipped = nameof(FolderSkipped);
        public const string FolderWouldBeCreated = nameof(FolderWouldBeCreated);
        public const string FolderWouldBeOverwritten = nameof(FolderWouldBeOverwritten);
        public const string InitializeTaskProcessException = nameof(InitializeTaskProcessException);
        public const string MessageSeparator = nameof(MessageSeparator);
        public const string NewFileCreated = nameof(NewFileCreated);
        public const string NewFileWouldBeCreated = nameof(NewFileWouldBeCreated);
        public const string NewVersionCreated = nameof(NewVersionCreated);
        public const string NewVersionWouldBeCreated = nameof(NewVersionWouldBeCreated);
        public const string NoCheckInVersion = nameof(NoCheckInVersion);
        public const string NoCheckInVersionAvailable = nameof(NoCheckInVersionAvailable);
        public const string StringFolderCreated = nameof(StringFolderCreated);
        public const string UndoCheckOutFailedFileOverwritten = nameof(UndoCheckOutFailedFileOverwritten);
        public const string VersioningDisabledSkipped = nameof(VersioningDisabledSkipped);
        public const string WouldBeOverwriteExistingFile = nameof(WouldBeOverwriteExistingFile);
    }
    public static partial class StringEnum
    {
        public static class Instance
        {
            public const string ApplicationTitle = nameof(ApplicationTitle);
            public const string ApprovalStatusLog = nameof(ApprovalStatusLog);
            public const string ApproverCommentsUpdation = nameof(ApproverCommentsUpdation);
            public const string CannotFetchCreatedDateFromXmlNoDocument = nameof(CannotFetchCreatedDateFromXmlNoDocument);
            public const string CannotFetchModifiedDateFromXmlNoDocument = nameof(CannotFetchModifiedDateFromXmlNoDocument);
            public const string CannotFetchXMLMigration = nameof(CannotFetchXMLMigration);
            public const string CannotFetchXMLMigrationAssignPlainText = nameof(CannotFetchXMLMigrationAssignPlainText);
            public const string CreatedDateErrorFormatString = nameof(CreatedDateErrorFormatString);
            public const string CreatedDateLog = nameof(CreatedDateLog);
            public const string DateUpdatedLog = nameof(DateUpdatedLog);
            public const string ExceptionOccured = nameof(ExceptionOccured);
            public const string FetchCreatedDateFromXmlErrorFormatString = nameof(FetchCreatedDateFromXmlErrorFormatString);
            public const string FetchedCreatedDateFromXmlLog = nameof(FetchedCreatedDateFromXmlLog);
            public const string FetchedDefaultCreatedDateLog = nameof(FetchedDefaultCreatedDateLog);
            public const string FetchedDefaultModifiedDateLog = nameof(FetchedDefaultModifiedDateLog);
            public const string FetchedModifiedDateFromXmlLog = nameof(FetchedModifiedDateFromXmlLog);
            public const string FetchingCreatedDateFromXmlLog = nameof(FetchingCreatedDateFromXmlLog);
            public const string FetchingModifiedDateFromXmlLog = nameof(FetchingModifiedDateFromXmlLog);
            public const string ImportApprovalStatus = nameof(ImportApprovalStatus);
            public const string ImportFileCreatedDateLog = nameof(ImportFileCreatedDateLog);
            public const string InvalidDateInKeyword = nameof(InvalidDateInKeyword);
            public const string KeywordHasNoValue = nameof(KeywordHasNoValue);
            public const string KeywordNoEntryError = nameof(KeywordNoEntryError);
            public const string KeywordNotFound = nameof(KeywordNotFound);
            public const string MetadataKeywordEntryNonExistent = nameof(MetadataKeywordEntryNonExistent);
            public const string Migration = nameof(Migration);
            public const string MigrationTitle = nameof(MigrationTitle);
            public const string ModifiedDateKeywordHasNoValue = nameof(ModifiedDateKeywordHasNoValue);
            public const string ModifiedDateLog = nameof(ModifiedDateLog);
            public const string ModifiedDateUpdation = nameof(ModifiedDateUpdation);
            public const string Period = nameof(Period);
            public const string RightCurveBracket = nameof(RightCurveBracket);
            public const string Space = nameof(Space);
            public const string UpdateModifiedDateErrorLog = nameof(UpdateModifiedDateErrorLog);
            public const string UpdateModifiedDateLog = nameof(UpdateModifiedDateLog);
            public const string UsingAlternateCreatedDateLog = nameof(UsingAlternateCreatedDateLog);
            public const string UsingAlternateValue = nameof(UsingAlternateValue);
            public const string UsingForcedApprovalStatus = nameof(UsingForcedApprovalStatus);
            public const string UsingForcedApprovalStatusPublish = nameof(UsingForcedApprovalStatusPublish);
            public const string UsingModifiedDateErrorLog = nameof(UsingModifiedDateErrorLog);
            public const string XmlInvalidDateCreatedLog = nameof(XmlInvalidDateCreatedLog);
            public const string XmlInvalidDateLog = nameof(XmlInvalidDateLog);
            public const string XmlInvalidDateLogPatthern = nameof(XmlInvalidDateLogPatthern);
            public const string XmlInvalidDatePatthern = nameof(XmlInvalidDatePatthern);
        }
    }
    public static partial class ValueConstants
    {
        public const string SP_ALTER_APPROVALSTATUS_ERROR = nameof(SP_ALTER_APPROVALSTATUS_ERROR);
        public const string SP_APPROVALCOMMENTS = nameof(SP_APPROVALCOMMENTS);
        public const string SP_APPROVALCOMMENTS_NOT_APPLICABLE = nameof(SP_APPROVALCOMMENTS_NOT_APPLICABLE);
        public const string SP_APPROVALSTATUS = nameof(SP_APPROVALSTATUS);
        public const string SP_APPROVALSTATUS_ERROR_TRACE = nameof(SP_APPROVALSTATUS_ERROR_TRACE);
        public const string SP_APPROVALSTATUS_VALUE_LOG = nameof(SP_APPROVALSTATUS_VALUE_LOG);
        public const string SP_CANNOT_APPLIED = nameof(SP_CANNOT_APPLIED);
        public const string SP_CHECKINCOMMENTS = nameof(SP_CHECKINCOMMENTS);
        public const string SP_COLUMN_NOTFOUND = nameof(SP_COLUMN_NOTFOUND);
        public const string SP_CONTROLCHARACTERS = nameof(SP_CONTROLCHARACTERS);
        public const string SP_CREATEDBY_ERROR_TRACE = nameof(SP_CREATEDBY_ERROR_TRACE);
        public const string SP_CTYPE_ERROR_WHILE = nameof(SP_CTYPE_ERROR_WHILE);
        public const string SP_EXCEPTION_THROWN = nameof(SP_EXCEPTION_THROWN);
        public const string SP_FILECONTENTTYPE_ERROR = nameof(SP_FILECONTENTTYPE_ERROR);
        public const string SP_FILECONTENTTYPE_ERROR_LOG = nameof(SP_FILECONTENTTYPE_ERROR_LOG);
        public const string SP_FILECREATEDBY = nameof(SP_FILECREATEDBY);
        public const string SP_FILECREATEDBY_COLUMN_NOTFOUND = nameof(SP_FILECREATEDBY_COLUMN_NOTFOUND);
        public const string SP_GET_USER_ID = nameof(SP_GET_USER_ID);
        public const string SP_INSTANCE = nameof(SP_INSTANCE);
        public const string SP_INSTEAD = nameof(SP_INSTEAD);
        public const string SP_INVALID_COLUMN_AVAILABLE = nameof(SP_INVALID_COLUMN_AVAILABLE);
        public const string SP_IS_ADMINISTRATION = nameof(SP_IS_ADMINISTRATION);
        public const string SP_MODIFIEDBY = nameof(SP_MODIFIEDBY);
        public const string SP_MODIFIEDBY_CONTROLCHARACTERS = nameof(SP_MODIFIEDBY_CONTROLCHARACTERS);
        public const string SP_MODIFIEDBY_ERROR_LOG = nameof(SP_MODIFIEDBY_ERROR_LOG);
        public const string SP_MODIFIEDBY_NOT_APPLICABLE = nameof(SP_MODIFIEDBY_NOT_APPLICABLE);
        public const string SP_NOT_APPLICABLE = nameof(SP_NOT_APPLICABLE);
        public const string SP_NOT_AVAILABLE_IN_FILE = nameof(SP_NOT_AVAILABLE_IN_FILE);
        public const string SP_NOUSERNAMEGROUP_FOUND = nameof(SP_NOUSERNAMEGROUP_FOUND);
        public const string SP_PROPERTY_MODIFIEDBY_RETRIVE = nameof(SP_PROPERTY_MODIFIEDBY_RETRIVE);
        public const string SP_PROPERTY_MODIFIEDBY_VALUE_RETRIVE = nameof(SP_PROPERTY_MODIFIEDBY_VALUE_RETRIVE);
        public const string SP_PROPERTY_MODIFIEDBY_WHILE_IMPORTING = nameof(SP_PROPERTY_MODIFIEDBY_WHILE_IMPORTING);
        public const string SP_PROPERTY_RETRIVE_LOG = nameof(SP_PROPERTY_RETRIVE_LOG);
        public const string SP_PROPERTY_RETRIVE_VALUE_LOG = nameof(SP_PROPERTY_RETRIVE_VALUE_LOG);
        public const string SP_PROPERTY_RETRIVE_VALUE_WHILE_IMPORTING_LOG = nameof(SP_PROPERTY_RETRIVE_VALUE_WHILE_IMPORTING_LOG);
        public const string SP_PUBLISHINGWORKFLOW = nameof(SP_PUBLISHINGWORKFLOW);
        public const string SP_RETRIEVE_USER_ID_LOG = nameof(SP_RETRIEVE_USER_ID_LOG);
        public const string SP_RETRIEVING_COLUMN_VALUE = nameof(SP_RETRIEVING_COLUMN_VALUE);
        public const string SP_URI = nameof(SP_URI);
        public const string SP_USERNAMEGROUP_NOTFOUND = nameof(SP_USERNAMEGROUP_NOTFOUND);
        public const string SP_USE_DEFAULTUSER = nameof(SP_USE_DEFAULTUSER);
        public const string SUCCESS__APPROVALSTATUS = nameof(SUCCESS__APPROVALSTATUS);
        public const string SUCCESS__CREATEDBY = nameof(SUCCESS__CREATEDBY);
        public const string SUCCESS__FOLDERCONTENTTYPE = nameof(SUCCESS__FOLDERCONTENTTYPE);
        public const string SUCCESS__MODIFIEDBY = nameof(SUCCESS__MODIFIEDBY);
        public const string XPLICA_EXPORT = nameof(XPLICA_EXPORT);
        public const string XPLICA_IMPORT = nameof(XPLICA_IMPORT);
    }
    public static partial class Compat
    {
        public static string CombineFormulaName(params object[] args) { return nameof(CombineFormulaName); }
        public static class DateTime
        {
            public static string MonthFormat(params object[] args) { return nameof(MonthFormat); }
            public static string MonthSPFormat(params object[] args) { return nameof(MonthSPFormat); }
            public static string STSdd_MM_yyyy_Format(params object[] args) { return nameof(STSdd_MM_yyyy_Format); }
            public static string YearFormat(params object[] args) { return nameof(YearFormat); }
            public static string YearFormatulaName(params object[] args) { return nameof(YearFormatulaName); }
            public static string YearFormatulaName1(params object[] args) { return nameof(YearFormatulaName1); }
        }
        public static string EvaluateFormula_SourceType_File(params object[] args) { return nameof(EvaluateFormula_SourceType_File); }
        public static string EvaluateFormula_SourceType_MetaData(params object[] args) { return nameof(EvaluateFormula_SourceType_MetaData); }
        public static string EvaluateFormula_SplitRegx(params object[] args) { return nameof(EvaluateFormula_SplitRegx); }
        public static string EvaluateFormula_Types_Default(params object[] args) { return nameof(EvaluateFormula_Types_Default); }
        public static string EvaluateFormula_Types_File(params object[] args) { return nameof(EvaluateFormula_Types_File); }
        public static string EvaluateFormula_Types_MetaData(params object[] args) { return nameof(EvaluateFormula_Types_MetaData); }
        public static string EvaluateFormula_VirtualAplhabet1(params object[] args) { return nameof(EvaluateFormula_VirtualAplhabet1); }
        public static string EvaluateFormula_Virtual_FilePath(params object[] args) { return nameof(EvaluateFormula_Virtual_FilePath); }
        public static class Functions
        {
            public static string NowFormulaName(params object[] args) { return nameof(NowFormulaName); }
        }
        public static string GetDayFormulaName(params object[] args) { return nameof(GetDayFormulaName); }
        public static string Operators_DoubleQuotAsDoubleQuotEscape_Replace1(params object[] args) { return nameof(Operators_DoubleQuotAsDoubleQuotEscape_Replace1); }
        public static string Operators_DoubleQuotAsEscape_Replace2(params object[] args) { return nameof(Operators_DoubleQuotAsEscape_Replace2); }
        public static string Operators_DoubleSingleQuotAsSingleQuotEscape_Replace1(params object[] args) { return nameof(Operators_DoubleSingleQuotAsSingleQuotEscape_Replace1); }
        public static string Operators_SingleQuotAsEscape_Replace2(params object[] args) { return nameof(Operators_SingleQuotAsEscape_Replace2); }
        public static string aspxspace(params object[] args) { return nameof(aspxspace); }
    }
    public static partial class ImportApplicationConstants
    {
        public const string AssignFieldsValueFailed = nameof(AssignFieldsValueFailed);
        public const string CheckInValidations = nameof(CheckInValidations);
        public const string ColumnSeparator = nameof(ColumnSeparator);
        public const string ConstantEmpty = nameof(ConstantEmpty);
        public const string EmptyVersionLabel = nameof(EmptyVersionLabel);
        public const string InvalidFieldValues = nameof(InvalidFieldValues);
        public const string MandatoryFieldsMissing = nameof(MandatoryFieldsMissing);
        public const string NotImported = nameof(NotImported);
        public const string SourceTypeFile = nameof(SourceTypeFile);
        public const string SourceTypeFolder = nameof(SourceTypeFolder);
        public const string StatusPrefix = nameof(StatusPrefix);
        public const string TaskTypeCheckIn = nameof(TaskTypeCheckIn);
        public const string TaskTypeCheckInFolders = nameof(TaskTypeCheckInFolders);
        public const string TaskTypeFileCopy = nameof(TaskTypeFileCopy);
        public const string TaskTypeFileImport = nameof(TaskTypeFileImport);
        public const string TaskTypeFileMove = nameof(TaskTypeFileMove);
        public const string TaskTypeFileSync = nameof(TaskTypeFileSync);
        public const string TaskTypeMetadataCopy = nameof(TaskTypeMetadataCopy);
        public const string TaskTypeMetadataImport = nameof(TaskTypeMetadataImport);
        public const string TaskTypeMetadataMove = nameof(TaskTypeMetadataMove);
        public const string TaskTypeMetadataUpdate = nameof(TaskTypeMetadataUpdate);
        public const string UnavailableColumnsMessage = nameof(UnavailableColumnsMessage);
        public const string UndoCheckOutFailedMessage = nameof(UndoCheckOutFailedMessage);
        public const string UnexpectedErrorSuffix = nameof(UnexpectedErrorSuffix);
        public const string UserPermissionMessagePrefix = nameof(UserPermissionMessagePrefix);
        public const string UserPermissionMessageSuffix = nameof(UserPermissionMessageSuffix);
        public const string WouldNotBeImported = nameof(WouldNotBeImported);
    }
    public static partial class ProtectedStrings
    {
        public static string AdsPathPrefix(params object[] args) { return nameof(AdsPathPrefix); }
        public static string AdsPathResolveError(params object[] args) { return nameof(AdsPathResolveError); }
        public static string AudienceSectionSeparator(params object[] args) { return nameof(AudienceSectionSeparator); }
        public static string AudienceSeparator(params object[] args) { return nameof(AudienceSeparator); }
        public static string AudienceSplitError(params object[] args) { return nameof(AudienceSplitError); }
        public static string AudienceUserResolveError(params object[] args) { return nameof(AudienceUserResolveError); }
        public static string AudienceVersionLogSource(params object[] args) { return nameof(AudienceVersionLogSource); }
        public static string BusinessDataValuePrefix(params object[] args) { return nameof(BusinessDataValuePrefix); }
        public static string DistinguishedNameSeparator(params object[] args) { return nameof(DistinguishedNameSeparator); }
        public static string EncodedPropertyIDError(params object[] args) { return nameof(EncodedPropertyIDError); }
        public static string FieldMessageSuffix(params object[] args) { return nameof(FieldMessageSuffix); }
        public static string GlobalAudienceLoadErrorPrefix(params object[] args) { return nameof(GlobalAudienceLoadErrorPrefix); }
        public static string GlobalAudienceLoadErrorSuffix(params object[] args) { return nameof(GlobalAudienceLoadErrorSuffix); }
        public static string GlobalAudienceMatchError(params object[] args) { return nameof(GlobalAudienceMatchError); }
        public static string InvalidLobValuePrefix(params object[] args) { return nameof(InvalidLobValuePrefix); }
        public static string LobCacheHit(params object[] args) { return nameof(LobCacheHit); }
        public static string LobColonParseError(params object[] args) { return nameof(LobColonParseError); }
        public static string LobFilterParseError(params object[] args) { return nameof(LobFilterParseError); }
        public static string LobFilterPrefix(params object[] args) { return nameof(LobFilterPrefix); }
        public static string LobFilterSuffix(params object[] args) { return nameof(LobFilterSuffix); }
        public static string LobLogSource(params object[] args) { return nameof(LobLogSource); }
        public static string LocalCachingActionDisplayName(params object[] args) { return nameof(LocalCachingActionDisplayName); }
        public static string LocalCachingActionName(params object[] args) { return nameof(LocalCachingActionName); }
        public static string LogSource(params object[] args) { return nameof(LogSource); }
        public static string MetadataLogSource(params object[] args) { return nameof(MetadataLogSource); }
        public static string MetadataUpdaterUnavailablePrefix(params object[] args) { return nameof(MetadataUpdaterUnavailablePrefix); }
        public static string NoValue(params object[] args) { return nameof(NoValue); }
        public static string PropertyIDCompileError(params object[] args) { return nameof(PropertyIDCompileError); }
        public static string PropertyIDErrorMiddle(params object[] args) { return nameof(PropertyIDErrorMiddle); }
        public static string PropertyIDErrorPrefix(params object[] args) { return nameof(PropertyIDErrorPrefix); }
        public static string PropertyIDErrorSuffix(params object[] args) { return nameof(PropertyIDErrorSuffix); }
        public static string RelatedFieldUpdateError(params object[] args) { return nameof(RelatedFieldUpdateError); }
        public static string ResolvedUserKey(params object[] args) { return nameof(ResolvedUserKey); }
        public static string RpcMultiValueDelimiter(params object[] args) { return nameof(RpcMultiValueDelimiter); }
        public static string ServerVersionCheckError(params object[] args) { return nameof(ServerVersionCheckError); }
        public static string UnresolvedSeparator(params object[] args) { return nameof(UnresolvedSeparator); }
        public static string ValidationLogSource(params object[] args) { return nameof(ValidationLogSource); }
    }
    public static partial class ImportingStrings
    {
        public const string And = nameof(And);
        public const string BackwardSlash = nameof(BackwardSlash);
        public const string CloseAngleBracket = nameof(CloseAngleBracket);
        public const string DestinationString = nameof(DestinationString);
        public const string Empty = nameof(Empty);
        public const string ForwardSlash = nameof(ForwardSlash);
        public const string GreatorThanWithQuote = nameof(GreatorThanWithQuote);
        public const string IsBetween = nameof(IsBetween);
        public const string LessThan = nameof(LessThan);
        public const string OpenAngleBracket = nameof(OpenAngleBracket);
        public const string Retain = nameof(Retain);
        public const string Select = nameof(Select);
        public const string SourceString = nameof(SourceString);
        public const string Step = nameof(Step);
        public const string WithQuote = nameof(WithQuote);
    }
    public static partial class Constant1
    {
        public const string text198 = nameof(text198);
        public const string text199 = nameof(text199);
        public const string text200 = nameof(text200);
        public const string text201 = nameof(text201);
        public const string text202 = nameof(text202);
        public const string text203 = nameof(text203);
        public const string text204 = nameof(text204);
        public const string text205 = nameof(text205);
        public const string text206 = nameof(text206);
        public const string text208 = nameof(text208);
        public const string text209 = nameof(text209);
        public const string text211 = nameof(text211);
        public const string text212 = nameof(text212);
        public const string text213 = nameof(text213);
        public const string text214 = nameof(text214);
        public const string text216 = nameof(text216);
        public const string text217 = nameof(text217);
        public const string text219 = nameof(text219);
        public const string text221 = nameof(text221);
        public const string text222 = nameof(text222);
    }
    public static partial class ApplicationConstants
    {
        public const string CSVMigration = TaskTypeValue.ContentImport; // the task type of a migration driven by a CSV list of paths: the runner's batch import (TaskRunner.ConstructorsAndPhases reads its batch file)
        public const string CSVMigrationv10 = nameof(CSVMigrationv10);
        public const string CopyMetaDataFileSuffix = nameof(CopyMetaDataFileSuffix);
        public static class CustomSourceColumns
        {
            public const string CustomSource = nameof(CustomSource);
        }
        public const string CustomSourceMigration = nameof(CustomSourceMigration);
        public const string CustomSourceMigrationv10 = nameof(CustomSourceMigrationv10);
        public const string DirectoryMetaDataFileSuffix = nameof(DirectoryMetaDataFileSuffix);
        public const string EvalLimitExpiryMessage = nameof(EvalLimitExpiryMessage);
        public const string ExceptionCategory = nameof(ExceptionCategory);
        public const string ExportFolderMatchMigration = nameof(ExportFolderMatchMigration);
        public const string FORWARDSLASH = nameof(FORWARDSLASH);
        public const string FileSeperator = "/"; // the separator of an item's relative URL (TaskRunner.ImportProcess joins it with Path.Separator2), which the new-file name is cut at
        public const string MetaDataFileSuffix = nameof(MetaDataFileSuffix);
        public const string MetadataFileValidationString = nameof(MetadataFileValidationString);
        public const string MetadataSchema = nameof(MetadataSchema);
        public const string MigrationCountPlaceHolder = nameof(MigrationCountPlaceHolder);
        public const string NA = nameof(NA);
        public const string OldMetaDataFileSuffix = nameof(OldMetaDataFileSuffix);
        public const string PREPEND_APPEND_FORMAT = "{0}{1}{2}"; // prefix text, name, suffix text, as the new-file name is put together (as 018's twin)
        public const string PackageAllMigrationv10 = nameof(PackageAllMigrationv10);
        public const string PackageMigrationv10 = nameof(PackageMigrationv10);
        public const string SelfContainedPackageMigration = nameof(SelfContainedPackageMigration);
        public const string SelfContainedPackageMigrationv10 = nameof(SelfContainedPackageMigrationv10);
        public const string Space = nameof(Space);
    }
    public static partial class ImportingColumns
    {
        public const string HistoryandAudit = nameof(HistoryandAudit);
        public const string IsEnabled = nameof(IsEnabled);
        public const string ItemFullPath = StringResource.SourcePathColumnName; // the entry's columns as TaskRunner.FolderImportConditions reads them
        public const string ItemServerPath = StringResource.DestinationUrlColumnName;
        public const string Metadata = nameof(Metadata);
        public const string OwnerandAuthor = nameof(OwnerandAuthor);
        public const string SharingSiteTitle = nameof(SharingSiteTitle);
        public const string SiteName = nameof(SiteName);
        public const string StructureSelection = nameof(StructureSelection);
        public const string TotalReimporFiles = nameof(TotalReimporFiles);
        public const string TotalReimporFolders = nameof(TotalReimporFolders);
        public const string TotalReimporSize = nameof(TotalReimporSize);
    }
    public static partial class Resource
    {
        public const string AppName = nameof(AppName);
        public const string ApplicationName = nameof(ApplicationName);
        public const string Common_Field = nameof(Common_Field);
        public const string Common_NewLineString = nameof(Common_NewLineString);
        public const string Common_Position = nameof(Common_Position);
        public const string Common_Remarks = nameof(Common_Remarks);
        public const string Common_TokenParseEnd = nameof(Common_TokenParseEnd);
        public const string Common_TokenParseStart = nameof(Common_TokenParseStart);
        public const string LogCategoryFormula = nameof(LogCategoryFormula);
        public const string ProcessManagement_ErrorLog_Category_MetadataRows = nameof(ProcessManagement_ErrorLog_Category_MetadataRows);
        public const string ProcessManagement_ErrorLog_Category_RetrieveMetadataRow = nameof(ProcessManagement_ErrorLog_Category_RetrieveMetadataRow);
        public const string ProcessManagement_ErrorLog_Category_RetrieveRow = nameof(ProcessManagement_ErrorLog_Category_RetrieveRow);
        public const string ProcessManagement_ErrorLog_Category_RetrieveRow_ForBatchdata = nameof(ProcessManagement_ErrorLog_Category_RetrieveRow_ForBatchdata);
        public const string ProcessManagement_ErrorLog_Category_SystemFile = nameof(ProcessManagement_ErrorLog_Category_SystemFile);
        public const string ProcessManagement_ErrorLog_Category_SystemFolder = nameof(ProcessManagement_ErrorLog_Category_SystemFolder);
        public const string ProcessManagement_ErrorLog_Category_UncForAllNetworkDrives = nameof(ProcessManagement_ErrorLog_Category_UncForAllNetworkDrives);
        public const string ProcessManagement_ErrorLog_Module = nameof(ProcessManagement_ErrorLog_Module);
        public const string ProcessManagement_ErrorLog_RenameFileName_Category_Renaming = nameof(ProcessManagement_ErrorLog_RenameFileName_Category_Renaming);
        public const string ProcessManagement_ErrorLog_RenameFileName_FileName = nameof(ProcessManagement_ErrorLog_RenameFileName_FileName);
        public const string ProcessManagement_ErrorLog_RenameFileName_FindCharacters = nameof(ProcessManagement_ErrorLog_RenameFileName_FindCharacters);
        public const string ProcessManagement_ErrorLog_RenameFileName_ReplaceCharacters = nameof(ProcessManagement_ErrorLog_RenameFileName_ReplaceCharacters);
        public const string TaskRunner_TokenParseEndIsEscapeString = nameof(TaskRunner_TokenParseEndIsEscapeString);
        public const string TaskRunner_TokenParseStartIsEscapeString = nameof(TaskRunner_TokenParseStartIsEscapeString);
    }
    public static partial class ResourceKeys
    {
        public const string RC_EVENTLOGEVENTSOURCE = nameof(RC_EVENTLOGEVENTSOURCE);
        public const string RC_FILE = nameof(RC_FILE);
        public const string RC_FILTER_1MONTH = nameof(RC_FILTER_1MONTH);
        public const string RC_FILTER_1WEEK = nameof(RC_FILTER_1WEEK);
        public const string RC_FILTER_LAST14DAYS = nameof(RC_FILTER_LAST14DAYS);
        public const string RC_FILTER_LAST7DAYS = nameof(RC_FILTER_LAST7DAYS);
        public const string RC_FILTER_LASTNDAYS = nameof(RC_FILTER_LASTNDAYS);
        public const string RC_FILTER_LASTWEEKEND = nameof(RC_FILTER_LASTWEEKEND);
        public const string RC_FILTER_THISMONTH = nameof(RC_FILTER_THISMONTH);
        public const string RC_FILTER_TODAY = nameof(RC_FILTER_TODAY);
        public const string RC_FILTER_YESTERDAY = nameof(RC_FILTER_YESTERDAY);
        public const string RC_FOLDER = nameof(RC_FOLDER);
        public const string RC_LOG_FAILEDTORETRIEVEFILEXMLTHUMBCORFOLDER = nameof(RC_LOG_FAILEDTORETRIEVEFILEXMLTHUMBCORFOLDER);
        public const string RC_SPLITSTRING_1MONTH = nameof(RC_SPLITSTRING_1MONTH);
        public const string RC_SPLITSTRING_1WEEK = nameof(RC_SPLITSTRING_1WEEK);
        public const string RC_SPLITSTRING_DATANAME = nameof(RC_SPLITSTRING_DATANAME);
        public const string RC_SPLITSTRING_LASTFOURNDDAYS = nameof(RC_SPLITSTRING_LASTFOURNDDAYS);
        public const string RC_SPLITSTRING_LASTNDAYS = nameof(RC_SPLITSTRING_LASTNDAYS);
        public const string RC_SPLITSTRING_LASTSEVENDAYS = nameof(RC_SPLITSTRING_LASTSEVENDAYS);
        public const string RC_SPLITSTRING_MONTH = nameof(RC_SPLITSTRING_MONTH);
        public const string RC_SPLITSTRING_TODAY = nameof(RC_SPLITSTRING_TODAY);
        public const string RC_SPLITSTRING_YESTERDAY = nameof(RC_SPLITSTRING_YESTERDAY);
    }
    public static partial class MessageConstants
    {
        public const string CHECKIN_FAILED = nameof(CHECKIN_FAILED);
        public const string ERROR = nameof(ERROR);
        public const string ERROR_WHILE_UPLOADING = nameof(ERROR_WHILE_UPLOADING);
        public const string FAILED = nameof(FAILED);
        public const string FAILURE = nameof(FAILURE);
        public const string FINALIZING = nameof(FINALIZING);
        public const string FINALIZING_VALIDATION = nameof(FINALIZING_VALIDATION);
        public const string FOLDER_IMPORT_FAILURE = nameof(FOLDER_IMPORT_FAILURE);
        public const string FOLDER_NOT_EXIST_IN_SITE = nameof(FOLDER_NOT_EXIST_IN_SITE);
        public const string FOLDER_NOT_UPDATED = nameof(FOLDER_NOT_UPDATED);
        public const string FOLDER_UPDATE_NOT_SUPPORTED = nameof(FOLDER_UPDATE_NOT_SUPPORTED);
        public const string LOCATING_FOLDER = nameof(LOCATING_FOLDER);
        public const string LOCATING_FOLDER1 = nameof(LOCATING_FOLDER1);
        public const string METADATA_PREPARE_FAILURE = nameof(METADATA_PREPARE_FAILURE);
        public const string Metadata_Update_Failure = nameof(Metadata_Update_Failure);
        public const string PREPARING = nameof(PREPARING);
        public const string ProductStatisticsTracking = nameof(ProductStatisticsTracking);
        public const string ReadBlockedErrorMessage = nameof(ReadBlockedErrorMessage);
        public const string SUCCESS = nameof(SUCCESS);
        public const string TASK_REIMPORT = nameof(TASK_REIMPORT);
        public const string UPDATING = nameof(UPDATING);
        public const string VALIDATION_FAILED = nameof(VALIDATION_FAILED);
    }
    public static partial class StringConstants
    {
        public const string AUTHOR = nameof(AUTHOR);
        public const string CONSTANT_STRING = nameof(CONSTANT_STRING);
        public const string CONTENTTYPEHIERRACHY_FOLDER = nameof(CONTENTTYPEHIERRACHY_FOLDER);
        public const string COPYNO = nameof(COPYNO);
        public const string CREATED = nameof(CREATED);
        public const string DOCUMENTSETCONTENTTYPENAME = nameof(DOCUMENTSETCONTENTTYPENAME);
        public const string EDITOR = nameof(EDITOR);
        public const string MODIFIED = nameof(MODIFIED);
        public const string SYSTEMACCOUNT = nameof(SYSTEMACCOUNT);
    }
    public static partial class SystemProperty
    {
        public const string _dateAcquired = nameof(_dateAcquired);
        public const string _proComment = nameof(_proComment);
        public const string _proCompany = nameof(_proCompany);
        public const string _proDescriptionAuthor = nameof(_proDescriptionAuthor);
        public const string _proGroup = nameof(_proGroup);
        public const string _proKeywords = nameof(_proKeywords);
        public const string _proMediaDuration = nameof(_proMediaDuration);
        public const string _proMediaEncodedBy = nameof(_proMediaEncodedBy);
        public const string _proMediaEncodedSoftware = nameof(_proMediaEncodedSoftware);
        public const string _proMediaProtected = nameof(_proMediaProtected);
        public const string _proMediaSampleRate = nameof(_proMediaSampleRate);
        public const string _proMediaWriter = nameof(_proMediaWriter);
        public const string _proOwner = nameof(_proOwner);
        public const string _proRating = nameof(_proRating);
        public const string _proSubject = nameof(_proSubject);
        public const string _proTitle = nameof(_proTitle);
        public const string _str_Attributes = nameof(_str_Attributes);
        public const string _str_CommentText = nameof(_str_CommentText);
        public const string _str_ComputerName = nameof(_str_ComputerName);
        public const string _str_Copyright = nameof(_str_Copyright);
        public const string _str_Height = nameof(_str_Height);
        public const string _str_ItemPathDisplay = nameof(_str_ItemPathDisplay);
        public const string _str_MediaAverageLevel = nameof(_str_MediaAverageLevel);
        public const string _str_MediaBitrate = nameof(_str_MediaBitrate);
        public const string _str_MediaChannels = nameof(_str_MediaChannels);
        public const string _str_MediaLengthInSeconds = nameof(_str_MediaLengthInSeconds);
        public const string _str_MediaOwner = nameof(_str_MediaOwner);
        public const string _str_NameWithoutExtension = nameof(_str_NameWithoutExtension);
        public const string _str_ParsingPath = nameof(_str_ParsingPath);
        public const string _str_UserName = nameof(_str_UserName);
        public const string _str_Width = nameof(_str_Width);
    }
    public static partial class DialogMessages
    {
        public const string LOG_FILEEXTENSIONCHECKFAILED_DUE_TO = nameof(LOG_FILEEXTENSIONCHECKFAILED_DUE_TO);
        public const string LOG_FILEWITHEXCEEDEDLIMIT_DUE_TO = nameof(LOG_FILEWITHEXCEEDEDLIMIT_DUE_TO);
        public const string LOG_FILEWITHEXCEEDEDLIMIT_FILEUPLOAD = nameof(LOG_FILEWITHEXCEEDEDLIMIT_FILEUPLOAD);
        public const string LOG_FOLDERNOTPROCESSED_ENSUREPHYSICALPATHFORFILEEXITS = nameof(LOG_FOLDERNOTPROCESSED_ENSUREPHYSICALPATHFORFILEEXITS);
        public const string LOG_FOLDERRENAMED_TOFILENAME = nameof(LOG_FOLDERRENAMED_TOFILENAME);
        public const string LOG_LASTUPDATETIMENOTSET = nameof(LOG_LASTUPDATETIMENOTSET);
        public const string LOG_REASON_404 = nameof(LOG_REASON_404);
        public const string LOG_UPLOADFOLDERSUSPENDED = nameof(LOG_UPLOADFOLDERSUSPENDED);
        public const string MAPPINGSETTINGS_FILE_FAILED = nameof(MAPPINGSETTINGS_FILE_FAILED);
        public const string STATUSERROR = nameof(STATUSERROR);
        public const string STATUS_FILEIMPORTCONDITIONJOBFAILED = nameof(STATUS_FILEIMPORTCONDITIONJOBFAILED);
        public const string STOPPEDIMPORTINGONCEKFOREXCEPTION = nameof(STOPPEDIMPORTINGONCEKFOREXCEPTION);
        public const string TASK_DOWNLOADLENGTHOFFILENAMEEXCEEDED = nameof(TASK_DOWNLOADLENGTHOFFILENAMEEXCEEDED);
        public const string TASK_DOWNLOADLENGTHOFFILENAMEEXCEEDED_O365 = nameof(TASK_DOWNLOADLENGTHOFFILENAMEEXCEEDED_O365);
        public const string TASK_DOWNLOAD_CONTAINSINVALIDCHARACTERS = nameof(TASK_DOWNLOAD_CONTAINSINVALIDCHARACTERS);
        public const string TASK_FILEIGNORED = nameof(TASK_FILEIGNORED);
        public const string TASK_FILEMAPPINGSETTINGS_NONBLANKFOLDERNAME = nameof(TASK_FILEMAPPINGSETTINGS_NONBLANKFOLDERNAME);
        public const string TASK_FILEMIGRATED_OVERWRITE = nameof(TASK_FILEMIGRATED_OVERWRITE);
        public const string TASK_FILENOTMIGRATED = nameof(TASK_FILENOTMIGRATED);
        public const string TASK_STATUSLENGTHERROR = nameof(TASK_STATUSLENGTHERROR);
    }
    public static partial class ConstantStrings
    {
        public const string DIRECTORYINFO_SECURITY_EXCEPTION_MESSAGE = nameof(DIRECTORYINFO_SECURITY_EXCEPTION_MESSAGE);
        public const string EXCEL_FILE_EXTENSION = nameof(EXCEL_FILE_EXTENSION);
        public const string FORWARDSLASH = "/"; // the URL separator its name states, not a text of the table (as 023's MigrationSettings)
        public static readonly char[] FORWARDSLASH_CHARACTER = { '/' }; // the same separator as a character
        public const string IMPORTINGFILES_SEARCHPATTERN = "*"; // the search pattern of the files and folders counted: all
        public const string ROOTLOCATION = nameof(ROOTLOCATION);
    }
    public static partial class TaskTypeValue
    {
        public const string ContentImport = nameof(ContentImport);
        public const string ContentImportPreview = nameof(ContentImportPreview);
        public const string ContentReimportPreview = nameof(ContentReimportPreview);
        public const string DocumentMigration = nameof(DocumentMigration);
        public const string DocumentMigrationPreview = nameof(DocumentMigrationPreview);
        public const string MetadataAddition = nameof(MetadataAddition);
        public const string MetadataAdditionPreview = nameof(MetadataAdditionPreview);
        public const string MetadataOnlyMigration = nameof(MetadataOnlyMigration);
        public const string MetadataReimport = nameof(MetadataReimport);
        public const string SharePointContentReimport = TaskRunner.REIMPORT_TASK_PREFIX + DocumentMigration; // the re-import of a document migration: TaskRunner.RunAndCancelTask names it by its re-import prefix (TaskRunner.REIMPORT_TASK_PREFIX) before the task's type
    }
    public static partial class ErrorLogNames
    {
        public const string CaptureDistributionLogName = nameof(CaptureDistributionLogName);
        public const string DropOffLibraryName = nameof(DropOffLibraryName);
        public const string Error = nameof(Error);
        public const string FileChecOutRelatedMessge = nameof(FileChecOutRelatedMessge);
        public const string FileImportRelatedMessge = nameof(FileImportRelatedMessge);
        public const string FileUploadRelatedMessage = nameof(FileUploadRelatedMessage);
    }
    public static partial class ErrorLogLocationFiles
    {
        public const string FileImportLogFile = nameof(FileImportLogFile);
        public const string General = nameof(General);
    }
    public static partial class SystemUserIDMessageTypes
    {
        public const string GeneralError = nameof(GeneralError);
        public const string ValueResolutionError = nameof(ValueResolutionError);
    }
    public static partial class GlobalConstants
    {
        public const string NOTSPECIFIED = nameof(NOTSPECIFIED);
        public const string SYSTEMUSERNOTFOUND = nameof(SYSTEMUSERNOTFOUND);
    }
    public static partial class ResourceConstants
    {
        public const string RC_EVENTLOGIMPORTTASKINGACTIVITYLOGLOGDATA = nameof(RC_EVENTLOGIMPORTTASKINGACTIVITYLOGLOGDATA);
        public const string RC_EVENTLOGPREPAREANDCHECKFILEMETADATA = nameof(RC_EVENTLOGPREPAREANDCHECKFILEMETADATA);
        public const string RC_EVENTLOGRENAMINGRULEVALIDATIONFAILED = nameof(RC_EVENTLOGRENAMINGRULEVALIDATIONFAILED);
        public const string RC_EVENTLOGUNABLETOPERFORMINCREMENTALMIGRATION = nameof(RC_EVENTLOGUNABLETOPERFORMINCREMENTALMIGRATION);
        public const string RC_EVENTLOGUPLOADFOLDERSTRUCTURE = nameof(RC_EVENTLOGUPLOADFOLDERSTRUCTURE);
    }
    public static partial class TraceMessages
    {
        public const string ALL_TRACE_ERROR_MESSAGE = nameof(ALL_TRACE_ERROR_MESSAGE);
        public const string CONTENTCREATION_PROCESS_LABEL = nameof(CONTENTCREATION_PROCESS_LABEL);
        public const string EXCEPTION_SOURCE1 = nameof(EXCEPTION_SOURCE1);
        public const string FOLDER_STATISTICS_LABEL = nameof(FOLDER_STATISTICS_LABEL);
        public const string FOLDER_TYPE_LABEL = nameof(FOLDER_TYPE_LABEL);
        public const string TASKRUNNER_PROCESS_LABEL = nameof(TASKRUNNER_PROCESS_LABEL);
    }
    public static partial class MetadataSkipKeyword
    {
        public const string Author = nameof(Author);
        public const string File_x0020_Created_x0020_Date = nameof(File_x0020_Created_x0020_Date);
        public const string File_x0020_Modified_x0020_Date = nameof(File_x0020_Modified_x0020_Date);
        public const string doc_Approval_Comment = nameof(doc_Approval_Comment);
        public const string doc_Approval_Status = nameof(doc_Approval_Status);
        public const string doc_Editor = nameof(doc_Editor);
    }
    public static partial class Strings
    {
        public const string AssemblyTitle = nameof(AssemblyTitle);
        public const string ExcelFileExtension = nameof(ExcelFileExtension);
        public const string GeneralExceptionalError = nameof(GeneralExceptionalError);
        public const string PercentageString = nameof(PercentageString);
    }
    public static partial class SchedulerMessages
    {
        public const string FILE_NAME_EXTRAOVERSIZE = nameof(FILE_NAME_EXTRAOVERSIZE);
        public const string FILE_NAME_OVERSIZE = nameof(FILE_NAME_OVERSIZE);
        public const string FILE_NAME_OVERSIZE_10 = nameof(FILE_NAME_OVERSIZE_10);
        public const string FOLDER_NAME_OVERSIZE = nameof(FOLDER_NAME_OVERSIZE);
        public const string FOLDER_NAME_OVERSIZE_10 = nameof(FOLDER_NAME_OVERSIZE_10);
        public const string PROCESS_DOCUMENT_FILES = nameof(PROCESS_DOCUMENT_FILES);
        public const string PROCESS_DOCUMENT_FOLDERS = nameof(PROCESS_DOCUMENT_FOLDERS);
        public const string TRUNCATE_EXCEPTION = nameof(TRUNCATE_EXCEPTION);
    }
    public static partial class ImportStrings
    {
        public const string FileCollectError = nameof(FileCollectError);
        public const string FileUpdateError = nameof(FileUpdateError);
        public const string FileUpdateFailedStatus = nameof(FileUpdateFailedStatus);
        public const string FileViewQuery = nameof(FileViewQuery);
        public const string FolderCollectError = nameof(FolderCollectError);
        public const string FolderCollectSource = nameof(FolderCollectSource);
        public const string FolderUpdateError = nameof(FolderUpdateError);
        public const string FolderUpdateFailedStatus = nameof(FolderUpdateFailedStatus);
        public const string FolderViewQuery = nameof(FolderViewQuery);
        public const string LegacyViewQuery = nameof(LegacyViewQuery);
        public const string LogSource = nameof(LogSource);
    }
    public static partial class TasksColumns
    {
        public static class TaskSLrLMetadataRule
        {
            public const string ModifiedColumn = nameof(ModifiedColumn);
        }
    }
    public static partial class StringResource
    {
        public const string ApplicationName = nameof(ApplicationName);
        public const string CanAllowPrepareMetadata = nameof(CanAllowPrepareMetadata);
        public const string CanAllowPrepareMetadataLongPathError = nameof(CanAllowPrepareMetadataLongPathError);
        public const string ConvertGEFileError = nameof(ConvertGEFileError);
        public const string DescendantAndCurrentFolders = nameof(DescendantAndCurrentFolders);
        public const string DescendantFolderOnly = nameof(DescendantFolderOnly);
        public const string DestinationUrlColumnName = nameof(DestinationUrlColumnName);
        public const string DestinationUrlEmptied = nameof(DestinationUrlEmptied);
        public const string EmptyString = nameof(EmptyString);
        public const string ExceptionMessage = nameof(ExceptionMessage);
        public const string FolderNewPathHandlingError = nameof(FolderNewPathHandlingError);
        public const string GoogleEarthIDConversionError = nameof(GoogleEarthIDConversionError);
        public const string GoogleEarthId = nameof(GoogleEarthId);
        public const string HyphenWithSpace = nameof(HyphenWithSpace);
        public const string InitializeConvertIDError = nameof(InitializeConvertIDError);
        public const string InvalidatefolderName = nameof(InvalidatefolderName);
        public const string LongPath = nameof(LongPath);
        public const string ParentDirectory = nameof(ParentDirectory);
        public const string RetriveFolderTraversal = nameof(RetriveFolderTraversal);
        public const string SourcePathColumnName = nameof(SourcePathColumnName);
        public const string SourceRetrieval = nameof(SourceRetrieval);
        public const string TaskSourceRetrieval = nameof(TaskSourceRetrieval);
        public const string TrueString = nameof(TrueString);
        public const string ZeroString = nameof(ZeroString);
    }
    public static partial class LocalizedStrings
    {
        public const string CheckinWork = nameof(CheckinWork);
        public const string ImportValidation = nameof(ImportValidation);
        public const string ImportWork = nameof(ImportWork);
        public const string PostProcess = nameof(PostProcess);
    }
    public static partial class SecurityResource
    {
        public const string InfoErrorMessage = nameof(InfoErrorMessage);
        public const string InfoFormulaErrorMessage = nameof(InfoFormulaErrorMessage);
        public const string InfoRegFormulaErrorMessage = nameof(InfoRegFormulaErrorMessage);
        public const string InfoSuccessMessage = nameof(InfoSuccessMessage);
        public const string InfoYearFormulaErrorMessage = nameof(InfoYearFormulaErrorMessage);
        public const string InfoYearFormulaMessage = nameof(InfoYearFormulaMessage);
        public const string InfoYearFormulaResultMessage = nameof(InfoYearFormulaResultMessage);
    }
    public static partial class AppRuntimeConstants
    {
        public static class PermissionDomainTemplates
        {
            public const string TEMPLATE_NAME_GRID = nameof(TEMPLATE_NAME_GRID);
        }
        public static class PermissionRoleAssignmentTemplates
        {
            public const string TEMPLATE_NAME_GRID = nameof(TEMPLATE_NAME_GRID);
        }
        public static class PermissionUserTemplates
        {
            public const string TEMPLATE_NAME_GRID = nameof(TEMPLATE_NAME_GRID);
        }
    }
    public static partial class TaskTrackerConstants
    {
        public const string FILEMIGRATING = nameof(FILEMIGRATING);
        public const string FOLDERUPDATE = nameof(FOLDERUPDATE);
    }
    public static partial class ValidationInfoConstants
    {
        public const string FileValidations = nameof(FileValidations);
        public const string FolderValidations = nameof(FolderValidations);
        public const string MetadataValidations = nameof(MetadataValidations);
    }
    public static partial class PathConstants
    {
        public const string FOWARDSLASH = nameof(FOWARDSLASH);
    }
    public static partial class StringResourceSID
    {
        public const string GetLevel = nameof(GetLevel);
        public const string IsGivenLevelFolderToApplyRules = nameof(IsGivenLevelFolderToApplyRules);
    }
    public static partial class GeneralConstants
    {
        public static class DefaultFilterOptions
        {
            public const string OR = nameof(OR);
        }
        public static class SpecialCharacters
        {
            public const string Dot = nameof(Dot);
        }
    }
    public static partial class Delimeter
    {
        public static char[] ToCharArray() { return nameof(ToCharArray).ToCharArray(); }
    }
    public static partial class ApplicationConstant
    {
        public const string TraceLogEntryTitle = nameof(TraceLogEntryTitle);
    }
    public static partial class GeneralFormats
    {
        public const string MetadataRuleShortDateTimeFormat = nameof(MetadataRuleShortDateTimeFormat);
    }
    public static partial class TaskType
    {
        public const string Checkin = nameof(Checkin);
        public const string Checkout = nameof(Checkout);
        public const string ConvertToPdf = nameof(ConvertToPdf);
        public const string DataImport = nameof(DataImport);
        public const string ExportBasedonPermissions = nameof(ExportBasedonPermissions);
        public const string ExportCSV = nameof(ExportCSV);
        public const string ExportCustom = nameof(ExportCustom);
        public const string ExportHTML = nameof(ExportHTML);
        public const string ExportImages = nameof(ExportImages);
        public const string ExportInventory = nameof(ExportInventory);
        public const string ExportPDF = nameof(ExportPDF);
        public const string ExportText = nameof(ExportText);
        public const string ExportThumbnails = nameof(ExportThumbnails);
        public const string ExportWithMetadata = nameof(ExportWithMetadata);
        public const string ExportWithMetadataAndSecurity = nameof(ExportWithMetadataAndSecurity);
        public const string ExportWordDocument = nameof(ExportWordDocument);
        public const string FolderListPropagation = nameof(FolderListPropagation);
        public const string FolderPropagation = nameof(FolderPropagation);
        public const string ImageImport = nameof(ImageImport);
        public const string Import = nameof(Import);
        public const string ImportFromXMLFileBasedonPermissions = nameof(ImportFromXMLFileBasedonPermissions);
        public const string ImportFromXmlFile = nameof(ImportFromXmlFile);
        public const string Incremental = nameof(Incremental);
        public const string IntegratedSearchPropagation = nameof(IntegratedSearchPropagation);
        public const string ListDataToImages = nameof(ListDataToImages);
        public const string ListDataToPdf = nameof(ListDataToPdf);
        public const string MergeIntoList = nameof(MergeIntoList);
        public const string Pdf2OfficeImport = nameof(Pdf2OfficeImport);
        public const string ReimportData = nameof(ReimportData);
        public const string SearchPropagation = nameof(SearchPropagation);
        public const string Sharing = nameof(Sharing);
        public const string SiteToFileHeirarchyDMC = nameof(SiteToFileHeirarchyDMC);
        public const string VersionHistoryTheater = nameof(VersionHistoryTheater);
        public const string XPlicaPackageToSiteDMC = nameof(XPlicaPackageToSiteDMC);
        public const string dropofffileimport = nameof(dropofffileimport);
        public const string dropofffilereimport = nameof(dropofffilereimport);
        public const string fileimport = nameof(fileimport);
        public const string filereimport = nameof(filereimport);
    }
    public static partial class TaskConstants
    {
        public const string CHOICE_TYPE_INFO = nameof(CHOICE_TYPE_INFO);
        public const string CONTENT_TYPE_IDFIELD_TYPE = nameof(CONTENT_TYPE_IDFIELD_TYPE);
        public const string CONTENT_TYPE_ID_FIELD_TYPE = nameof(CONTENT_TYPE_ID_FIELD_TYPE);
        public const string FILE_PROPERTY = nameof(FILE_PROPERTY);
        public const string FOLDER_PROPERTY = nameof(FOLDER_PROPERTY);
        public const string FUNCTIONAL = nameof(FUNCTIONAL);
        public const string GAP = nameof(GAP);
        public const string MANAGED_KEYWORDS_FIELD_INTERNAL_NAME = nameof(MANAGED_KEYWORDS_FIELD_INTERNAL_NAME);
        public const string MANAGED_METADATA_FIELD_TYPE = nameof(MANAGED_METADATA_FIELD_TYPE);
        public const string METADATA = nameof(METADATA);
        public const string MULTICHOICE_TYPE_INFO = nameof(MULTICHOICE_TYPE_INFO);
        public const string PATH = nameof(PATH);
        public const string PROCESS_STATUS = nameof(PROCESS_STATUS);
        public const string PR_CATEGORY_IMPORTER = nameof(PR_CATEGORY_IMPORTER);
        public const string SPECIFIC = nameof(SPECIFIC);
        public const string STATUS = nameof(STATUS);
    }
    public static partial class TaskValidationStatus
    {
        public const string Error = nameof(Error);
        public const string Validated = nameof(Validated);
    }
    public static partial class MembershipGroupType
    {
        public const string Member = nameof(Member);
        public const string Owner = nameof(Owner);
        public const string RequestorObject = nameof(RequestorObject);
        public const string Visitor = nameof(Visitor);
    }
    public static partial class FileTransferStatusResult
    {
        public const string EvalMetadataRuleTableError = nameof(EvalMetadataRuleTableError);
        public const string IgnoredBasedOnRule = nameof(IgnoredBasedOnRule);
        public const string InvalidFilename = nameof(InvalidFilename);
        public const string LengthyFilenameLimitedMetadataNetwork = nameof(LengthyFilenameLimitedMetadataNetwork);
        public const string LengthyFilenameLimitedMetadataSystem = nameof(LengthyFilenameLimitedMetadataSystem);
        public const string LengthyFilenameMetadataImport = nameof(LengthyFilenameMetadataImport);
        public const string LengthyFilenameSkippedMetadataImport = nameof(LengthyFilenameSkippedMetadataImport);
        public const string MetadataImportProgress = nameof(MetadataImportProgress);
        public const string SkippedMetadataImport = nameof(SkippedMetadataImport);
        public const string SourceRetrievalException = nameof(SourceRetrievalException);
    }
    public static partial class TaskActionType
    {
        public const string DeleteWebContent = nameof(DeleteWebContent);
        public const string ReplicateWebToList = nameof(ReplicateWebToList);
        public const string ReplicateWebToWeb = nameof(ReplicateWebToWeb);
        public const string ViewContentInPlace = nameof(ViewContentInPlace);
    }
    public static partial class ProductDocumentMimeType
    {
        public const string Video = nameof(Video);
    }
    /// <summary>The result codes an item's activity record carries (TaskRunner.FileAndUpdateProcess stores them as numbers and logs them).</summary>
    public enum ErrorID
    {
        GenericFailure = 1,
        EvalLimitExpired,
        FileImportFailure,
        FileMetadataFailure,
        FolderCannotUpdate,
        FolderNotMoved,
        FolderUpdateFailure,
        ChunkingFailure,
        ReadFailed,
        SetMetadataFailed,
        SetMetadataSucceeded,
        UnexpectedCompletion
    }
    public static class ErrorIDExtensions
    {
        public static int ToInt32(this ErrorID id) { return (int)id; }
    }
    public static partial class LogTypes
    {
        public const string KnownError = nameof(KnownError);
    }
    public static partial class ApplicationUtil
    {
        public const string CallingApplicationName = nameof(CallingApplicationName);
    }
    public static partial class ResourceManager
    {
        public static string GetResource(params object[] args) { return nameof(GetResource); }
    }
    public static partial class Messages
    {
        public const string ImpProfiles_FormulaRemainingString = nameof(ImpProfiles_FormulaRemainingString);
        public const string ImpProfiles_InvalidCombineForumula = nameof(ImpProfiles_InvalidCombineForumula);
        public const string ImpProfiles_InvalidDateTimeFormatFormula = nameof(ImpProfiles_InvalidDateTimeFormatFormula);
        public const string ImpProfiles_InvalidDayCourseFormula = nameof(ImpProfiles_InvalidDayCourseFormula);
        public const string ImpProfiles_InvalidFormula = nameof(ImpProfiles_InvalidFormula);
        public const string ImpProfiles_InvalidMonthFormula = nameof(ImpProfiles_InvalidMonthFormula);
        public const string ImpProfiles_InvalidSubstringForumula = nameof(ImpProfiles_InvalidSubstringForumula);
        public const string ImpProfiles_InvalidSubstringcombineFormula = nameof(ImpProfiles_InvalidSubstringcombineFormula);
        public const string ImpProfiles_InvalidTimetoStingformat = nameof(ImpProfiles_InvalidTimetoStingformat);
        public const string ImpProfiles_InvalidYearFormula = nameof(ImpProfiles_InvalidYearFormula);
        public const string ImpProfiles_InvalidcombineFormula = nameof(ImpProfiles_InvalidcombineFormula);
        public const string ImpProfiles_RegularExpression = nameof(ImpProfiles_RegularExpression);
        public const string LOGFILES_MESSAGE_SECURITY_NONEXIST = nameof(LOGFILES_MESSAGE_SECURITY_NONEXIST);
        public const string LOGFILES_MESSAGE_SECURITY_USER = nameof(LOGFILES_MESSAGE_SECURITY_USER);
        public const string LOGFILE_MESSAGE_CREATEFOLDERASDOCUMENTSET = nameof(LOGFILE_MESSAGE_CREATEFOLDERASDOCUMENTSET);
        public const string LOGFILE_MESSAGE_CREATEFOLDER_ERROR = nameof(LOGFILE_MESSAGE_CREATEFOLDER_ERROR);
        public const string LOGFILE_MESSAGE_DELETE_EXISTINGFOLDER = nameof(LOGFILE_MESSAGE_DELETE_EXISTINGFOLDER);
        public const string LOGFILE_MESSAGE_DOCUMENTSET_ALREADYEXISTS = nameof(LOGFILE_MESSAGE_DOCUMENTSET_ALREADYEXISTS);
        public const string LOGFILE_MESSAGE_DOCUMENTSET_OVERWRITE = nameof(LOGFILE_MESSAGE_DOCUMENTSET_OVERWRITE);
        public const string LOGFILE_MESSAGE_EXISTINGFOLDER_OVERWRITE = nameof(LOGFILE_MESSAGE_EXISTINGFOLDER_OVERWRITE);
        public const string LOGFILE_MESSAGE_IMPORT_OVERWRITE = nameof(LOGFILE_MESSAGE_IMPORT_OVERWRITE);
        public const string LOGFILE_MESSAGE_READ_FILE_CREATEFOLDER = nameof(LOGFILE_MESSAGE_READ_FILE_CREATEFOLDER);
        public const string LOGFILE_MESSAGE_SECURITY_FOLDERPROCESS_IGNORE = nameof(LOGFILE_MESSAGE_SECURITY_FOLDERPROCESS_IGNORE);
    }
    public static partial class Labels
    {
        public const string TaskName = nameof(TaskName);
    }
    /// <summary>The task-type names that TaskRunner.ImportProcess reads from the runner's _settings (placeholders as above).</summary>
    public partial class TaskTypeNames
    {
        public string ImportDocuments => nameof(ImportDocuments);
        public string Import => nameof(Import);
        public string RepeatLastTask => nameof(RepeatLastTask);
        public string Reimport => nameof(Reimport);
    }
}
