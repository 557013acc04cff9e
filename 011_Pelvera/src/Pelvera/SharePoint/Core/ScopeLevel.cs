namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines the searchScopes for an search query
    /// </summary>
    public enum ScopeLevel
    {
        /// <summary>
        /// Searches in Current Site and it sub-sites only
        /// </summary>
        CurrentSiteAndSubSite = 0,

        /// <summary>
        /// Searches in All Content in the index
        /// </summary>
        AllContentInIndex
    }
}
