namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines the scope of Field (WEB/LIST)
    /// </summary>
    public enum FieldScope
    {
        /// <summary>
        /// Web is the default value of an uninitialized FieldScope.
        /// </summary>
        Web = 0,
        List
    }
}
