// The migrator's string table as the runner TaskRunner names it (Pelvera.XPlica.Exporting.StringResource: the column
// names of a migration batch list and the import kinds); neither the migrator library (018) nor any file of the first
// commit holds it. Each member is a placeholder that holds its own name (BUILD.md).
namespace Pelvera.XPlica.Exporting
{
    internal static class StringResource
    {
        public const string CMMigrationDocVersion = nameof(CMMigrationDocVersion);
        public const string CMMigrationListIdColumnName = nameof(CMMigrationListIdColumnName);
        public const string CMMigrationMetadataNewFolderColumnName = nameof(CMMigrationMetadataNewFolderColumnName);
        public const string CloudQuickImport = nameof(CloudQuickImport);
        public const string CreateTopLevelFolder = nameof(CreateTopLevelFolder);
        public const string DocVersion = nameof(DocVersion);
        public const string FolderImportOptionColumnName = nameof(FolderImportOptionColumnName);
        public const string LinkItemColumnName = nameof(LinkItemColumnName);
        public const string LinkName = nameof(LinkName);
        public const string LocalQuickImport = nameof(LocalQuickImport);
        public const string TopLevelFolderName = nameof(TopLevelFolderName);
    }
}
