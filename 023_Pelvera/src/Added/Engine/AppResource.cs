// The engine's resource strings AppResource (TaskRunnerCore.ProcessFoldersAndItems: action names, statuses, remarks, log function names).
// Placeholders per BUILD.md "Hidden strings": each text holds its own name; only members whose name or the SharePoint/CAML
// protocol states the text (separators, internal field and type names, query tags) carry it; S_Empty, by its name, is the empty text
// (TaskRunnerCore.ProcessFoldersAndItems creates a folder itself with AddFolder(S_Empty)).
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class AppResource
    {
        internal static string AD_AttachmentNotAllowd => nameof(AD_AttachmentNotAllowd);
        internal static string AD_CreateSubFolder_Error => nameof(AD_CreateSubFolder_Error);
        internal static string AD_DeleteFileAttachmentsAction_Error => nameof(AD_DeleteFileAttachmentsAction_Error);
        internal static string AD_End_Processing_Error => nameof(AD_End_Processing_Error);
        internal static string AD_OverwriteFileDeleteAction_Error => nameof(AD_OverwriteFileDeleteAction_Error);
        internal static string AD_ReplicateFile_Error => nameof(AD_ReplicateFile_Error);
        internal static string AD_ReplicateFolder_Error => nameof(AD_ReplicateFolder_Error);
        internal static string AD_UpdateFolder_Error => nameof(AD_UpdateFolder_Error);
        internal static string AN_AttachmentName => nameof(AN_AttachmentName);
        internal static string AN_CouldNotFindIdentifyAttachments => nameof(AN_CouldNotFindIdentifyAttachments);
        internal static string AN_DeleteAttachment => nameof(AN_DeleteAttachment);
        internal static string AN_DeleteFile => nameof(AN_DeleteFile);
        internal static string AN_DeleteFolder => nameof(AN_DeleteFolder);
        internal static string AN_ExportingSingleAttachment => nameof(AN_ExportingSingleAttachment);
        internal static string AN_OverwriteFile => nameof(AN_OverwriteFile);
        internal static string AN_Trace => nameof(AN_Trace);
        internal static string AN_UpdateFolder => nameof(AN_UpdateFolder);
        internal static string AN_UpdateMetadata => nameof(AN_UpdateMetadata);
        internal static string BreakLine => nameof(BreakLine);
        internal static string ClassName => nameof(ClassName);
        internal static string E_CreateSubFolder => nameof(E_CreateSubFolder);
        internal static string M_UD_CreateNewLI => nameof(M_UD_CreateNewLI);
        internal static string M_UD_ProcessRemObj => nameof(M_UD_ProcessRemObj);
        internal static string RP_DeleteFolder_Error => nameof(RP_DeleteFolder_Error);
        internal static string RP_InvalidItemRef_Error => nameof(RP_InvalidItemRef_Error);
        internal static string RP_InvalidSourceRef_Error => nameof(RP_InvalidSourceRef_Error);
        internal static string RP_NewFolderCreation_Error => nameof(RP_NewFolderCreation_Error);
        internal static string RS_DeletionOfAttachments => nameof(RS_DeletionOfAttachments);
        internal static string RS_Error => nameof(RS_Error);
        internal static string RS_FileDeleted => nameof(RS_FileDeleted);
        internal static string RS_FileOverwriteError => nameof(RS_FileOverwriteError);
        internal static string RS_FileOverwritten => nameof(RS_FileOverwritten);
        internal static string RS_FilesDeleted => nameof(RS_FilesDeleted);
        internal static string RS_FolderDeleted => nameof(RS_FolderDeleted);
        internal static string RS_GeneralError => nameof(RS_GeneralError);
        internal static string RS_ItemCreated => nameof(RS_ItemCreated);
        internal static string RS_ItemReplicationError => nameof(RS_ItemReplicationError);
        internal static string RS_ItemUpdateError => nameof(RS_ItemUpdateError);
        internal static string RS_ItemUpdated => nameof(RS_ItemUpdated);
        internal static string RS_MetadataMismatch => nameof(RS_MetadataMismatch);
        internal static string RS_NoMetadataMatch => nameof(RS_NoMetadataMatch);
        internal static string RS_SubFolderReplications => nameof(RS_SubFolderReplications);
        internal static string RS_SubfoldersCreated => nameof(RS_SubfoldersCreated);
        internal static string RS_Success => nameof(RS_Success);
        internal static string RS_WithErrors => nameof(RS_WithErrors);
        internal static string S_Empty => string.Empty;
        internal static string WP_AttachmentReplication_Failed => nameof(WP_AttachmentReplication_Failed);
        internal static string WP_DestinationAssociated => nameof(WP_DestinationAssociated);
        internal static string WP_DestinationMetaDataNotMatched => nameof(WP_DestinationMetaDataNotMatched);
        internal static string WP_FolderNameColMismatch => nameof(WP_FolderNameColMismatch);
        internal static string WP_ItemNameColMismatch => nameof(WP_ItemNameColMismatch);
    }
}
