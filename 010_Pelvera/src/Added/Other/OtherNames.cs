// Names under which the other version's folders call code that stands elsewhere, missing from the first commit.
// Each hands on to the one that holds the work: DocumentImport.AppContext (App.Models' ImportJob) is the task
// activity log of DocumentImport.ProcessHost; ListValueSplitter.SqlText (BdcFields' SiteContext,
// the "LoginName LIKE" user filter) is 017's SqlText; Evaluation.ConnectionStringBuilder (MetadataImport) is DocKIT's FileInfoFetcher;
// Resources.ImportOptions (DocumentImport) is the model's FileOptions; Pelvera.BrivoLix.Importing.Model.MetadataOptions
// (MetadataImport's ImportOptions2) is the model's MetadataOptions.
namespace DocumentImport
{
    public static class AppContext
    {
        public static TaskActivityLog ActivityLog
        {
            get { return ProcessHost.ActivityLog; }
        }
    }
}

namespace ListValueSplitter
{
    public static class SqlText
    {
        /// <summary>Escapes the wildcard characters of a LIKE filter value (017's SqlText).</summary>
        public static string EscapeWildcardUnquoted(string query)
        {
            return Pelvera.Windows.Application.Text.SqlText.EscapeWildcardUnquoted(query);
        }
    }
}

namespace Evaluation
{
    public static class ConnectionStringBuilder
    {
        /// <summary>The OLE DB connection string of a metadata file; the sheet to read comes back in sheetName.</summary>
        public static string GenerateConnectionString(string filePath, ref string sheetName)
        {
            return Pelvera.DocKIT.FileInfoFetcher.GenerateConnectionString(filePath, ref sheetName);
        }
    }
}

namespace Resources
{
    /// <summary>The file options of the model, whose nested ExistingFileSettingsOptions the callers name.</summary>
    public class ImportOptions : Pelvera.Dockit.Importing.Model.FileOptions
    {
    }
}

namespace Pelvera.BrivoLix.Importing.Model
{
    public static class MetadataOptions
    {
        public const Pelvera.Dockit.Importing.Model.MetadataOptions ImportAll = Pelvera.Dockit.Importing.Model.MetadataOptions.ImportAll;
    }
}
