namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Defines the WebAPI handler type
    /// </summary>
    public enum WebApiHandlerType
    {
        /// <summary>
        /// Explicit values keep Soap as the default and fix the stored numbers.
        /// </summary>
        Soap = 0,
        Rest = 1
    }
}
