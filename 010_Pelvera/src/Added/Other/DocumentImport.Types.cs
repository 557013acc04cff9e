// What the other version's engine half in DocumentImport (ImportTask and DocumentImporter's partial files in the
// build of these folders) derives from and reads, missing from the first commit.
namespace DocumentImport
{
    /// <summary>The base of ImportTask.</summary>
    public abstract class AssignerBase
    {
    }

    /// <summary>Handles the import of the items ImportTask is given.</summary>
    public interface IImportHandler
    {
    }

    /// <summary>Assigns metadata and permissions to what ImportTask imports.</summary>
    public interface IAssignmentProvider
    {
    }

    /// <summary>The base of DocumentImporter.</summary>
    public abstract partial class ExportTaskBase
    {
    }

    public interface IExportJob
    {
    }

    public interface IExportTarget
    {
    }

    /// <summary>A row of the activity log, by its type (EntryType).</summary>
    public class ActivityLogEntry
    {
        public string EntryType;
    }

    /// <summary>An imported item's row by its url (Url).</summary>
    public class ListInfo
    {
        public string Url;
    }
}

namespace Resources
{
    /// <summary>The state of an import session on a site; LookupOutcome is how a lookup value resolved.</summary>
    public class ImportSessionState
    {
        public enum LookupOutcome
        {
        }
    }
}
