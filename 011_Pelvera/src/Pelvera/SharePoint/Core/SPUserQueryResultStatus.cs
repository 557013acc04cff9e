namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines the result status for SearchUser operation
    /// </summary>
    public enum SPUserQueryResultStatus
    {
        /// <summary>
        /// No user is found
        /// </summary>
        NotFound,

        /// <summary>
        /// Found a valid user
        /// </summary>
        Found,

        /// <summary>
        /// Matched multiple successesful users
        /// </summary>
        Multiple
    }
}
