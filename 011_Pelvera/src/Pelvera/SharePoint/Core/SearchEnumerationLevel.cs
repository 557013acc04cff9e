namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines an search enumeration level whether to enumerate over all the items or just items only
    /// </summary>
    public enum SearchEnumerationLevel
    {
        /// <summary>
        /// Searches for all
        /// </summary>
        All = 0,

        /// <summary>
        /// Searches for items only
        /// </summary>
        ItemsOnly
    }
}
