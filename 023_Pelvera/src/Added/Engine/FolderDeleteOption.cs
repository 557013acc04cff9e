// What a delete does with a folder's contents: read by the engine (TaskRunnerCore.Start/.UpdateProcess/.ProcessFoldersAndItems), UpdateRunner and 022's folder
// options page (FolderOptions.TraverseFolder).
namespace Pelvera.DocKIT.AllList.Updating
{
    /// <summary>What happens to a folder's contents when the folder is deleted.</summary>
    public enum FolderDeleteOption
    {
        None,
        DeleteFolderItems,
        DeleteItemButKeepFoldersIntact,
        DeleteTopLevelItemsOnly,
        // 022's folder options page (App/MetadataPages/FolderOptionsPage): what a delete does with a traversed folder.
        DeleteFolder,
        FailImport,
        SkipFolders,
        NoAction = None,
        // The engine's delete options (TaskRunnerCore.UpdateProcess): the folder's items go at once, or everything goes.
        DeleteFolderItemsInstantly,
        DeleteAll
    }
}
