// The message string table the main version's TaskRunnerCore partials name as XPlicaListManagement15.Resources
// .MessageResourceStrings, which no file of the first commit holds. Placeholders per BUILD.md: each member returns its own
// name. Resources is a namespace here (not a class), so it doesn't hide Properties.Resources where XPlicaListManagement15
// is imported.
namespace Pelvera.XPlica.Exporting.XPlicaListManagement15.Resources
{
    internal static class MessageResourceStrings
    {
        public static string ErrorCreatingRomWebServiceIntance => nameof(ErrorCreatingRomWebServiceIntance);
        public static string ErrorEscapingUrl => nameof(ErrorEscapingUrl);
        public static string ErrorGettingCurrentUser => nameof(ErrorGettingCurrentUser);
        public static string ErrorLoadingLocalCachingRecords => nameof(ErrorLoadingLocalCachingRecords);
        public static string ErrorWhileGettingListInstance => nameof(ErrorWhileGettingListInstance);
        public static string ErrorWhileGettingObject => nameof(ErrorWhileGettingObject);
        public static string ErrorWhileLoadingAdvancedMappings => nameof(ErrorWhileLoadingAdvancedMappings);
        public static string InternalErrorText => nameof(InternalErrorText);
        public static string WarningText => nameof(WarningText);
    }
}
