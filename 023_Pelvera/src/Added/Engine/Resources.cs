// Resource strings Resource (TaskRunner.Core: BDC, audience and RPC value texts) and Resources (TaskRunnerCore.ItemUsersAndContentType:
// user, content type and rename remarks). ErrorLabel and the three content type errors are formats; each keeps its arguments.
// Placeholders per BUILD.md "Hidden strings": each text holds its own name; only members whose name or the SharePoint/CAML
// protocol states the text (separators, internal field and type names, query tags) carry it.
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class Resource
    {
        internal static string ActionName_DoesFolderContainingItems => nameof(ActionName_DoesFolderContainingItems);
        internal static string ActionName_EnumerateFolders => nameof(ActionName_EnumerateFolders);
        internal static string MessageCategory_Alert => nameof(MessageCategory_Alert);
        internal static string MessageCategory_BDC => nameof(MessageCategory_BDC);
        internal static string MessageCategory_Help => nameof(MessageCategory_Help);
        internal static string MessageCategory_LOB => nameof(MessageCategory_LOB);
        internal static string MessageLog_1894WebSVCError => nameof(MessageLog_1894WebSVCError);
        internal static string MessageLog_GlobalAudience => nameof(MessageLog_GlobalAudience);
        internal static string MessageLog_IsRpcString => nameof(MessageLog_IsRpcString);
        internal static string MessageLog_LCFormat => nameof(MessageLog_LCFormat);
        internal static string MessageLog_LCMatchAndEncodingFailed => nameof(MessageLog_LCMatchAndEncodingFailed);
        internal static string MessageLog_LCSplittedFailed => nameof(MessageLog_LCSplittedFailed);
        internal static string MessageLog_Migrate2010Audience => nameof(MessageLog_Migrate2010Audience);
        internal static string MessageLog_ResolveAndSetControlValue => nameof(MessageLog_ResolveAndSetControlValue);
        internal static string MessageLog_ResolveGroup => nameof(MessageLog_ResolveGroup);
        internal static string MessageLog_SPGroup => nameof(MessageLog_SPGroup);
        internal static string MessageLog_SplittingEntity => nameof(MessageLog_SplittingEntity);
        internal static string MessageLog_SplittingEntityFilter => nameof(MessageLog_SplittingEntityFilter);
        internal static string MessageLog_UseridentitytypeERR => nameof(MessageLog_UseridentitytypeERR);
        internal static string MessageLog_YesEntityDataFound => nameof(MessageLog_YesEntityDataFound);
        internal static string MessageLog_YesLCDataFound => nameof(MessageLog_YesLCDataFound);
        internal static string MessageType_DoesFolderContainingItems => nameof(MessageType_DoesFolderContainingItems);
        internal static string MessageType_EnumerateFolders => nameof(MessageType_EnumerateFolders);
        internal static string MessageType_GetPropertyID => nameof(MessageType_GetPropertyID);
        internal static string MessageType_LoadGlobalAudience => nameof(MessageType_LoadGlobalAudience);
        internal static string MessageType_ResolveLCAndMetadata => nameof(MessageType_ResolveLCAndMetadata);
        internal static string MessageType_ResolvePropertyField => nameof(MessageType_ResolvePropertyField);
        internal static string MessageType_SplitLCValue => nameof(MessageType_SplitLCValue);
        internal static string MessageType_SplitPropertyID => nameof(MessageType_SplitPropertyID);
        internal static string MessageType_StringOperation => nameof(MessageType_StringOperation);
        internal static string StringValue_AudienceSeparator => nameof(StringValue_AudienceSeparator);
        internal static string StringValue_CloseBrace => nameof(StringValue_CloseBrace);
        internal static string StringValue_CommaSeparator => ",";
        internal static string StringValue_FormatValue => nameof(StringValue_FormatValue);
        internal static string StringValue_LDAP => nameof(StringValue_LDAP);
        internal static string StringValue_LOBFilter => nameof(StringValue_LOBFilter);
        internal static string StringValue_LOBQuery => nameof(StringValue_LOBQuery);
        internal static string StringValue_ResultStatus => nameof(StringValue_ResultStatus);
        internal static string StringValue_ResultStatusClose => nameof(StringValue_ResultStatusClose);
        internal static string StringValue_RpcMultiValueComponentSeparator => nameof(StringValue_RpcMultiValueComponentSeparator);
        internal static string StringValue_RpcMultiValueSeparator => ";#";
        internal static string StringValue_RpcMultiValueString_HashHash => nameof(StringValue_RpcMultiValueString_HashHash);
        internal static string StringValue_RpcNotUser => nameof(StringValue_RpcNotUser);
        internal static string StringValue_Unknown => nameof(StringValue_Unknown);
        internal static string StringValue_UploadFileResolveHandler => nameof(StringValue_UploadFileResolveHandler);
        internal static string StringValue_UserProperty => nameof(StringValue_UserProperty);
    }

    internal static class Resources
    {
        internal static string AlternateContentTypeDestinationNameIsValid => nameof(AlternateContentTypeDestinationNameIsValid);
        internal static string AlternateFileCreatedUserID => nameof(AlternateFileCreatedUserID);
        internal static string AlternateFileModifiedUserID => nameof(AlternateFileModifiedUserID);
        internal static string AlternateUserName => nameof(AlternateUserName);
        internal static string ContainsInvallid => nameof(ContainsInvallid);
        internal static string ContentTypeIsFolderType => nameof(ContentTypeIsFolderType) + " {0}";
        internal static string ContentTypeNameIsReserved => nameof(ContentTypeNameIsReserved) + " {0}";
        internal static string ContentTypeNotExists => nameof(ContentTypeNotExists) + " {0}";
        internal static string DestinationFileCreated => nameof(DestinationFileCreated);
        internal static string DestinationFileCreatedUserID => nameof(DestinationFileCreatedUserID);
        internal static string DestinationFileModifiedLabel => nameof(DestinationFileModifiedLabel);
        internal static string DoesNotExistInLookupFile => nameof(DoesNotExistInLookupFile);
        internal static string ErrorInSetContentType => nameof(ErrorInSetContentType);
        internal static string ErrorLabel => nameof(ErrorLabel) + " {0} {1}";
        internal static string ErrorNoPermissionToImport => nameof(ErrorNoPermissionToImport);
        internal static string FileContentTypeError => nameof(FileContentTypeError);
        internal static string FileCreatedByErrorLabel => nameof(FileCreatedByErrorLabel);
        internal static string FileCreatedUserID => nameof(FileCreatedUserID);
        internal static string FileModifiedByErrorLabel => nameof(FileModifiedByErrorLabel);
        internal static string FileModifiedUserID => nameof(FileModifiedUserID);
        internal static string FileUnExpectedError => nameof(FileUnExpectedError);
        internal static string FolderContentType => nameof(FolderContentType);
        internal static string FolderSortedByContentType => nameof(FolderSortedByContentType);
        internal static string IsNotValid => nameof(IsNotValid);
        internal static string IsNotValidLabel => nameof(IsNotValidLabel);
        internal static string IsNotValidModifiedByLabel => nameof(IsNotValidModifiedByLabel);
        internal static string IsValid => nameof(IsValid);
        internal static string IsValidLabel => nameof(IsValidLabel);
        internal static string IsValidModifiedByLabel => nameof(IsValidModifiedByLabel);
        internal static string LookupColumn => nameof(LookupColumn);
        internal static string NotRenamed => nameof(NotRenamed);
        internal static string NotRenamedAsFileContainsInvalidnameLabel => nameof(NotRenamedAsFileContainsInvalidnameLabel);
        internal static string ProcessLogging => nameof(ProcessLogging);
        internal static string Renamed => nameof(Renamed);
        internal static string SortedByCreatedBy => nameof(SortedByCreatedBy);
        internal static string SortedByModifiedBy => nameof(SortedByModifiedBy);
        internal static string Unknown => nameof(Unknown);
        internal static string UnknownContentTypeOption => nameof(UnknownContentTypeOption);
    }
}
