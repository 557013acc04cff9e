// CommonConstants: the column type names and log texts the engine's partials read (TaskRunnerCore.Export names the class
// in Pelvera.XPlica.Exporting, where the partials of ProcessManagement find it too). Missing from the first commit; each
// member is a placeholder holding its own name (moved here from StringTables.ProcessManagement.cs).
namespace Pelvera.XPlica.Exporting
{
    internal static partial class CommonConstants
    {
        public const string CT_DATETIME = nameof(CT_DATETIME);
        public const string CT_MANAGED_METADATA_TIME_ZONE = nameof(CT_MANAGED_METADATA_TIME_ZONE);
        public const string CT_URL = nameof(CT_URL);
        public const string ERROR_LOG_CATEGORY = nameof(ERROR_LOG_CATEGORY);
        public const string ErrorSetSystemFieldValue = nameof(ErrorSetSystemFieldValue);
        public const string MethodUndoFile = nameof(MethodUndoFile);
        public const string MethodUpdateMetadataValue = nameof(MethodUpdateMetadataValue);
    }
}
