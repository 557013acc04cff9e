// Common strings of the migrator engine. Their texts are not in the first commit: each member is a placeholder that holds
// its own name, written as the callers use it.
namespace Pelvera.XPlica.Exporting
{
    public static class CommonStrings
    {
        public const string m_iBatchDescriptorDefaultInteger = nameof(m_iBatchDescriptorDefaultInteger);
        public const string m_sApplicationName = nameof(m_sApplicationName);
        public const string m_sDefaultTempStorageColumnNameHeader = nameof(m_sDefaultTempStorageColumnNameHeader);
        public const string m_sErrorLogName = nameof(m_sErrorLogName);
        public const string m_sMissingColumnExceptionMessage = nameof(m_sMissingColumnExceptionMessage);
        public const string m_sMissingMetadataColumnExceptionMessage = nameof(m_sMissingMetadataColumnExceptionMessage);
        public const string m_sPathToMetadataColumnHeader = nameof(m_sPathToMetadataColumnHeader);
        public const string m_sVersionLabelMetadataColumnHeader = nameof(m_sVersionLabelMetadataColumnHeader);
    }
}
