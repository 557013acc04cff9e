namespace Pelvera.SharePoint.Core.Extensions
{
    /// <summary>
    /// The returned text is always English "Yes" or "No", never localized.
    /// </summary>
    public static class BooleanExtension
    {
        /// <summary>
        /// Translates the boolean value into Yes/No
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public static string ToYesNoString(this bool value) => value ? "Yes" : "No";
    }
}
