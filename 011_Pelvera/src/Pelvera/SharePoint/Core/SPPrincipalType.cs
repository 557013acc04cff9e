namespace Pelvera.SharePoint.Core
{
    using Microsoft.SharePoint.Client.Utilities;

    /// <summary>
    /// Defines the pelvera equivalent of <see cref="PrincipalType"/>.
    /// </summary>
    public enum SPPrincipalType
    {
        /// <summary>
        /// Powers of two allow combining values as flags, though the enum has no Flags attribute.
        /// </summary>
        None = 0,
        User = 1,
        DistributionList = 2,
        SecurityGroup = 4,
        SharePointGroup = 8,
        All = 16
    }
}
