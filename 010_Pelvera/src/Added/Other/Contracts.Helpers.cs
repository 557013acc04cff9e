// Helpers of the other version's import sources (namespaces Contracts and Evaluation), missing from the first commit.
// Each is the shared DocKIT library's own under the name Export.Data and MetadataImport call it by.
using Pelvera.DocKIT;

namespace Contracts
{
    /// <summary>The product's settings, read for the list delimiter of the batch, log and report files (ImportJob,
    /// FileEntryTable): the same reader as ExportContracts.ExportWriter.</summary>
    public class SessionRecorder : ExportContracts.ExportWriter
    {
        public string GetDelimiter()
        {
            return JetTextDelimiter;
        }

        public string GetSessionName()
        {
            return JetTextDelimiter;
        }
    }

    /// <summary>The OLE DB connection string of a batch, log or metadata file (DocKIT's FileInfoFetcher); the sheet or
    /// table name to read comes back in tableName.</summary>
    public static class ConnectionStringHelper
    {
        public static string Build(string filePath, ref string tableName)
        {
            return FileInfoFetcher.GenerateConnectionString(filePath, ref tableName);
        }

        public static string BuildConnectionString(string filePath, ref string tableName)
        {
            return FileInfoFetcher.GenerateConnectionString(filePath, ref tableName);
        }
    }

    /// <summary>The default of a move rule's path and name: empty, as the model's SourceMoveItem.TargetLocation.</summary>
    public partial class AppPaths
    {
        public static string GetMoveRuleDefault()
        {
            return string.Empty;
        }
    }
}

namespace Evaluation
{
    /// <summary>MetadataImport's name of Contracts.AppPaths.</summary>
    public static class FileInspector
    {
        public static string GetMoveRuleDefault()
        {
            return Contracts.AppPaths.GetMoveRuleDefault();
        }
    }
}
