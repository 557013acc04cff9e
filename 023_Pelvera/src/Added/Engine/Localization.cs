// Localization: the engine's progress, action and error texts (TaskRunnerCore.UpdateProcess: the update process and its action
// names; New_Folder is the batch file column the UpdateRunner reads, BatchFileFields.New_Folder), and StringResources,
// Strings, StringHelper: the log and section texts of TaskRunnerCore.RequestHandlers/.cs and the path separators of .ProcessFoldersAndItems.
// Placeholders per BUILD.md "Hidden strings": each text holds its own name; only members whose name or the SharePoint
// protocol states the text (separators, SharePoint type names, date formats) carry it. ImportDocuments, the task type of
// the lookup-file route (TaskRunnerCore.UpdateProcess), is the library (batch) wizard's task type that the task is saved under.
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal static class Localization
    {
        internal static string Action => nameof(Action);
        internal static string ActionColumn => nameof(ActionColumn);
        internal static string Asterisk => "*";
        internal static string BatchFileReadError => nameof(BatchFileReadError);
        internal static string Cancelled => nameof(Cancelled);
        internal static string CategroyDestinationField => nameof(CategroyDestinationField);
        internal static string CategroyUpdate => nameof(CategroyUpdate);
        internal static string CouldntcreateDestinationfolder => nameof(CouldntcreateDestinationfolder);
        internal static string CreateAsNewItem => nameof(CreateAsNewItem);
        internal static string CreateAsNewItemFolder => nameof(CreateAsNewItemFolder);
        internal static string CreateNew => nameof(CreateNew);
        internal static string CreateNewItem => nameof(CreateNewItem);
        internal static string CreateNewItemAndFolder => nameof(CreateNewItemAndFolder);
        internal static string CreateNewVersion => nameof(CreateNewVersion);
        internal static string DESTINATION_FILE => nameof(DESTINATION_FILE);
        internal static string DESTINATION_FOLDER_NOT_FOUND => nameof(DESTINATION_FOLDER_NOT_FOUND);
        internal static string DeleteAllItemsButRetainTHeFolders => nameof(DeleteAllItemsButRetainTHeFolders);
        internal static string DeleteAttachments => nameof(DeleteAttachments);
        internal static string DeleteFolderItemsAndTheFolders => nameof(DeleteFolderItemsAndTheFolders);
        internal static string DeleteFolderWithItemsInThatFolderOnly => nameof(DeleteFolderWithItemsInThatFolderOnly);
        internal static string DeleteFoldersOnlyWithItems => nameof(DeleteFoldersOnlyWithItems);
        internal static string DeleteItem => nameof(DeleteItem);
        internal static string DestinationFileNotFound => nameof(DestinationFileNotFound);
        internal static string DestinationPathNotFound => nameof(DestinationPathNotFound);
        internal static string Destination_Folder_Not_Found => nameof(Destination_Folder_Not_Found);
        internal static string Destination_Library_Not_Found => nameof(Destination_Library_Not_Found);
        internal static string Destination_Library_URL => nameof(Destination_Library_URL);
        internal static string ERROR => nameof(ERROR);
        internal static string FileUpdateAction => nameof(FileUpdateAction);
        internal static string FolderOnly => nameof(FolderOnly);
        internal static string ForwardSlash => "/";
        internal static string ImportDataCode => nameof(ImportDataCode);
        internal static string ImportDocuments => Pelvera.DocKIT.AllList.Updating.ListManagement.LibraryTaskTypeName;
        internal static string ItemActionError => nameof(ItemActionError);
        internal static string Item_Level_Metadata_Read_Error => nameof(Item_Level_Metadata_Read_Error);
        internal static string LinkTitleNoMenu => nameof(LinkTitleNoMenu);
        internal static string LinkTitle_For_Title_Column_Not_Supported_In_Import => nameof(LinkTitle_For_Title_Column_Not_Supported_In_Import);
        internal static string Name => nameof(Name);
        internal static string New_Folder => Pelvera.DocKIT.AllList.Updating.MigrationSettings.LocalizedResStrings.Current.BatchFileFields.New_Folder;
        internal static string New_Name => nameof(New_Name);
        internal static string NotComplete => nameof(NotComplete);
        internal static string NotCompleteByLimit => nameof(NotCompleteByLimit);
        internal static string Not_Found_Reference_Or_ActionColumn => nameof(Not_Found_Reference_Or_ActionColumn);
        internal static string Overwrite => nameof(Overwrite);
        internal static string OverwriteAsNewVersion => nameof(OverwriteAsNewVersion);
        internal static string OverwriteItem => nameof(OverwriteItem);
        internal static string OverwriteVersion => nameof(OverwriteVersion);
        internal static string Process_Option_Read_Error => nameof(Process_Option_Read_Error);
        internal static string TaskRunnerCore_UpdateProcess_1 => nameof(TaskRunnerCore_UpdateProcess_1);
        internal static string TaskRunnerCore_UpdateProcess_Completed => nameof(TaskRunnerCore_UpdateProcess_Completed);
        internal static string TaskRunnerCore_UpdateProcess_Unable_to_read_the_destination_library_ => nameof(TaskRunnerCore_UpdateProcess_Unable_to_read_the_destination_library_);
        internal static string Task_Status_Tracking_Error => nameof(Task_Status_Tracking_Error);
        internal static string Title => nameof(Title);
        internal static string USER_DEFINED_COLUMNS_NOT_FOUND => nameof(USER_DEFINED_COLUMNS_NOT_FOUND);
        internal static string Unable_to_read_the_destination_library_ => nameof(Unable_to_read_the_destination_library_);
        internal static string UpdateFolders => nameof(UpdateFolders);
        internal static string UpdateListItems => nameof(UpdateListItems);
        internal static string UpdateORCreateNew => nameof(UpdateORCreateNew);
        internal static string UpdateOrCreate => nameof(UpdateOrCreate);
        internal static string UpdateProcess => nameof(UpdateProcess);
        internal static string UserCancellation => nameof(UserCancellation);
    }

    internal static class StringResources
    {
        internal static string CamlQueryFileDirRef => nameof(CamlQueryFileDirRef);
        internal static string CamlQueryFileLeafRef => nameof(CamlQueryFileLeafRef);
        internal static string CamlQueryFileRef => nameof(CamlQueryFileRef);
        internal static string ErrorCollecting => nameof(ErrorCollecting);
        internal static string ErrorGettingFileUrl => nameof(ErrorGettingFileUrl);
        internal static string ErrorPreparingFolder => nameof(ErrorPreparingFolder);
        internal static string ErrorPreparingSubFolder => nameof(ErrorPreparingSubFolder);
        internal static string EventError => nameof(EventError);
        internal static string PreparatedOneFolder => nameof(PreparatedOneFolder);
        internal static string PreparedItems => nameof(PreparedItems);
        internal static string SeqAllListFolderUpdater => nameof(SeqAllListFolderUpdater);
        internal static string SeqAllListUpdater => nameof(SeqAllListUpdater);
        internal static string WceErrorString2 => nameof(WceErrorString2);
    }

    internal static class Strings
    {
        internal static string FileName => nameof(FileName);
        internal static string SectionPrepare => nameof(SectionPrepare);
        internal static string sectionPrepareInternalRule => nameof(sectionPrepareInternalRule);
    }

    internal static class StringHelper
    {
        internal const string BackSlash = "\\";
        internal const string ForwardSlash = "/";
    }
}
