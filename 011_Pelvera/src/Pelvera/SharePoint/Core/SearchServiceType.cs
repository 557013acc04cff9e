namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines the type of search service
    /// </summary>
    public enum SearchServiceType
    {
        /// <summary>
        /// FASTSearch is 0 and so the default; None is last, not zero.
        /// </summary>
        FASTSearch = 0,
        EnterpriseSearch,
        StandardSearch,
        None
    }
}
