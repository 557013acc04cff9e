namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines the searchUser query type (LoginName/DisplayName/EmailAddress/Auto)
    /// </summary>
    public enum SPUserQueryType
    {
        /// <summary>
        /// Auto is the default query type when none is chosen.
        /// </summary>
        Auto = 0,
        LoginName,
        DisplayName,
        EmailAddress,
        TrimmedLoginName
    }
}
