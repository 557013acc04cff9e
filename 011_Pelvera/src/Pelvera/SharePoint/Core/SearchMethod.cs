namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines the search method 
    /// </summary>
    public enum SearchMethod
    {
        /// <summary>
        /// Regular search method when SharePoint search service is used
        /// </summary>
        Regular = 0,

        /// <summary>
        /// FAST search method when Microsoft fast search service is used
        /// </summary>
        FAST
    }
}
