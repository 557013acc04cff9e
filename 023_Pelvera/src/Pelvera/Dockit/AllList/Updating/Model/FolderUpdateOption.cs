namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>
    /// Members take implicit values in declaration order: 0 to 3 the item choices, 4 to 7 the folder-property choices of 022's folder options page.
    /// </summary>
    public enum FolderUpdateOption
    {
        UpdateSubFoldersButNotItems,
        UpdateTopLevelItemsOnly,
        UpdateAllItemsButNotSubFolders,
        UpdateAllItemsAndSubFolders,
        // 022's folder options page (App/MetadataPages/FolderOptionsPage): which folder properties an update of a
        // traversed folder writes.
        NoAction,
        NotMatchingFolderProperties,
        MatchingFolderProperties,
        AllFolderProperties,
    }
}
