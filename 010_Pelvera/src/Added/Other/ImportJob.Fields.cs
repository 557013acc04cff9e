// The fields of Export.Data's ImportJob (its constructors, properties and methods in Export/Data/ImportJob.cs use
// them), missing from the first commit; each one's type is that of the property or call that reads it.
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;

namespace Export.Data
{
    public partial class ImportJob
    {
        // The project's settings tables (created by GenerateStructure).
        private SiteConnectionSettings mainTable;
        private FlagTable metadataSettingsTable;
        private BufferingSettings statisticsTable;
        private ColumnMappingSettings fileSettings;
        private TextValueTable mappingSettings;
        private SummaryPropertySource sourceTables;
        private CustomPropertySource targetTables;
        private AttributeFlagsRow extraTables;
        private MoveRuleTable errorTables;
        private a.ImportOptions importOptions;
        private a.ConnectionSettings connectionSettings;
        private Pelvera.DocKIT.Controls.ColumnMapping columnMappings;

        // Loaders and writers created on first use.
        private MetadataWriter tableLoader;
        private FileEntryTable importWriter;
        private ActivityReporter previewLoader;

        // The batch and metadata files being read.
        private string batchFilePath;
        private string dataSheetName;
        private string metadataFilePath;
        private string secondaryFilePath;
        private string errorFile;
        private string statusMessage;
        private string warningMessage;
        private bool hasChanges;
        private bool copyFiles;
        private bool isPageMode;
        private string[] separators;
        private Dictionary<int, string[]> recordIndex;
        private DataTable importedTable;
        private DataTable metadataColumns;
        private long totalRows;
        private long metadataRowCount;
        private Pelvera.Windows.Application.Data.OpenXmlManager openXmlReader;
        private StreamReader lineReader;
        private FileStream dataStream;

        // The log file read by OpenLogFile and ReadGroupCounts: its reader and the row read past the last position.
        private Contracts.SessionRecorder sessionRecorder;
        private OleDbDataReader logReader;
        private int sessionIndex;
        private string sessionComment;
        private int sessionErrors;
    }
}
