namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>
    /// Members take implicit values 0 to 3 in declaration order.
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
