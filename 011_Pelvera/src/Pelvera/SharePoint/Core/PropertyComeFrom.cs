namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines the source of the field either from [System], [Others]
    /// </summary>
    public enum PropertyComeFrom
    {
        /// <summary>
        /// Zero makes system fields the default of an uninitialized value.
        /// </summary>
        SharePointSystemFields = 0,
        UserDefinedFields
    }
}
