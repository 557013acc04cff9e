// MetadataImport's import project base, its settings tables and the handlers it creates for a working mode
// (ImportDocument, ExportJob), missing from the first commit.
namespace MetadataImport
{
    /// <summary>The import project that ImportDocument is (a target's name and type).</summary>
    public abstract partial class TemplateHost : Contracts.DataProjectBase
    {
        protected TemplateHost(string targetName, string targetType) : base(targetName, targetType)
        {
        }
    }

    public partial class DataTableSchema : Evaluation.RecordBase
    {
    }

    public partial class ConnectionTableSchema : Evaluation.RecordBase
    {
    }

    public partial class ImportOptions : Evaluation.RecordBase
    {
    }

    public partial class SourceTable : Evaluation.RecordBase
    {
    }

    public partial class DestinationTable : Evaluation.RecordBase
    {
    }

    public partial class QueryContext : Evaluation.RecordBase
    {
    }

    public class FlagRecord : Evaluation.RecordBase
    {
    }

    /// <summary>The column mapping's stored values (ImportOptions2.Values).</summary>
    public class ValueStore : Evaluation.RecordBase
    {
    }

    // ExportFileHandler (the export files of a working mode) is in Added/Other/SettingsTables.SourceLoaders.cs.

    /// <summary>Writes the project's data of a working mode.</summary>
    public partial class DataWriter
    {
        public DataWriter(string workingMode)
        {
        }
    }

    // SourceConnector and JobExporter (the source handler of a working mode) are in Added/Other/SettingsTables.SourceLoaders.cs.
}

namespace a
{
    public partial class FileLocator : Contracts.EditableRowBase
    {
    }

    public partial class ProfileSchema : Contracts.EditableRowBase
    {
    }

    public partial class ConnectionSettings : Contracts.EditableRowBase
    {
    }

    public partial class ImportOptions : Contracts.EditableRowBase
    {
    }
}

namespace Export.Data
{
    /// <summary>Loads a preview of the import's rows (Export.Data's ImportJob.PreviewLoader and MetadataDataSet.Reporter;
    /// App.Models' ImportJob as HistoryView).</summary>
    public partial class ActivityReporter
    {
        public ActivityReporter(Pelvera.DocKIT.TaskBase project)
        {
            this.project = project;
        }
    }

    public class AttributeFlagsRow : Contracts.EditableRowBase
    {
    }

    public partial class ChoiceProvider : Contracts.EditableRowBase
    {
    }

    public partial class CustomPropertyAccessor : Contracts.EditableRowBase
    {
    }

    public partial class SummaryPropertyAccessor : Contracts.EditableRowBase
    {
    }
}
