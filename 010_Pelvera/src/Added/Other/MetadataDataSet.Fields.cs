// The fields of Export.Data's MetadataDataSet and SummaryPropertySource (Export/Data/FileSystemFolderImport.cs uses
// them), missing from the first commit; each one's type is that of the property or call that reads it.
using System.Data;

namespace Export.Data
{
    public partial class MetadataDataSet
    {
        // The project's settings tables (created by GenerateStructure).
        private SiteConnectionSettings sourceFiles;
        private FlagTable folders;
        private BufferingSettings fields;
        private DocumentMetadataRow imports;
        private TextValueTable settings;
        private CustomPropertySource pages;
        private AttributeFlagsRow logs;
        private MoveRuleTable tasks;

        // Loaders created on first use.
        private MetadataWriter writer;
        private FileEntryTable validator;
        private ActivityReporter reporter;

        private bool hasChanges;
        private bool forceSave;
        private bool skipWriterFlush;
        // The metadata sheet read by CountRows and LoadColumns, and the destination checks they make (the same fields
        // as App.Models' MetadataImportSet: nothing sets them, so the destination path column is not required).
        private DataTable previewTable;
        private bool checkDestinationPath;
        private string importMode;
    }

    public partial class SummaryPropertySource
    {
        private SummaryPropertyAccessor childTable;

        // The one-row table's table, working row and current column under the names this class reads them by.
        private DataTable dataTable
        {
            get { return m_DataTable; }
            set { m_DataTable = value; }
        }

        private DataRow currentRow
        {
            get { return m_DataRow; }
        }

        private string currentColumn
        {
            get { return m_FieldName; }
            set { m_FieldName = value; }
        }
    }
}
