// The members of the other version's one-row settings tables and loaders that their callers use (missing from the
// first commit): each table keeps its values in the attribute columns of its own table, an unset value reads as its
// default; a name under which a second file of the same caller reads the same value (MetadataImport's ImportDocument
// and its Generated half, App.Models' and Export.Data's ImportJob) reads the same cell.
using System.Data;
using System.IO;

namespace MetadataImport
{
    public partial class DataTableSchema
    {
        public DataTableSchema()
        {
            CreateTable(nameof(DataTableSchema));
        }

        public DataTable InnerTable
        {
            get { return Table; }
        }
    }

    public partial class ConnectionTableSchema
    {
        public ConnectionTableSchema()
        {
            CreateTable(nameof(ConnectionTableSchema));
        }

        public DataTable InnerTable
        {
            get { return Table; }
        }
    }

    /// <summary>The project's import options: whether each row needs a path, and the attachment path format.</summary>
    public partial class ImportOptions
    {
        private const int DefaultAttachmentPathFormat = 0x7800;

        public ImportOptions()
        {
            CreateTable(nameof(ImportOptions), nameof(IsPathRequired), typeof(bool), nameof(AttachmentPathFormat), typeof(int));
        }

        public DataTable InnerTable
        {
            get { return Table; }
        }

        public bool IsPathRequired
        {
            get { return ReadValue(nameof(IsPathRequired), false); }
            set { WriteValue(nameof(IsPathRequired), value, false); }
        }

        public int AttachmentPathFormat
        {
            get { return ReadValue(nameof(AttachmentPathFormat), DefaultAttachmentPathFormat); }
            set { WriteValue(nameof(AttachmentPathFormat), value, DefaultAttachmentPathFormat); }
        }
    }

    /// <summary>The destination of the project: its production server and user, and the element the path source names
    /// (z86OZ, with its text dae).</summary>
    public partial class DestinationTable
    {
        public DestinationTable()
        {
            CreateTable(nameof(DestinationTable), nameof(ProductionServer), typeof(string), nameof(ProductionServerUser), typeof(string),
                nameof(z86OZ), typeof(string), nameof(dae), typeof(string));
        }

        public DataTable InnerTable
        {
            get { return Table; }
        }

        public string ProductionServer
        {
            get { return ReadValue(nameof(ProductionServer), ""); }
            set { WriteValue(nameof(ProductionServer), value, ""); }
        }

        public string ProductionServerUser
        {
            get { return ReadValue(nameof(ProductionServerUser), ""); }
            set { WriteValue(nameof(ProductionServerUser), value, ""); }
        }

        public string z86OZ
        {
            get { return ReadValue(nameof(z86OZ), ""); }
            set { WriteValue(nameof(z86OZ), value, ""); }
        }

        public string dae
        {
            get { return ReadValue(nameof(dae), ""); }
            set { WriteValue(nameof(dae), value, ""); }
        }
    }
}

namespace a
{
    /// <summary>Where the project's files are found: the task's folder (daf).</summary>
    public partial class FileLocator
    {
        public FileLocator()
        {
            CreateTable(nameof(FileLocator), nameof(daf), typeof(string));
        }

        public string daf
        {
            get { return ReadValue(nameof(daf), ""); }
            set { WriteValue(nameof(daf), value, ""); }
        }
    }

    /// <summary>The output settings of an import task: the folder its settings are kept in (SettingsPath).</summary>
    public partial class ConnectionSettings
    {
        public ConnectionSettings()
        {
            CreateTable(nameof(ConnectionSettings), nameof(SettingsPath), typeof(string));
        }

        public string SettingsPath
        {
            get { return ReadValue(nameof(SettingsPath), ""); }
            set { WriteValue(nameof(SettingsPath), value, ""); }
        }
    }

    /// <summary>Export.Data's import options: whether files missing from the source are reported.</summary>
    public partial class ImportOptions
    {
        public ImportOptions()
        {
            CreateTable(nameof(ImportOptions), nameof(ReportMissingFiles), typeof(bool));
        }

        internal DataTable SchemaTable
        {
            get { return Table; }
        }

        public bool ReportMissingFiles
        {
            get { return ReadValue(nameof(ReportMissingFiles), false); }
            set { WriteValue(nameof(ReportMissingFiles), value, false); }
        }
    }
}

namespace Export.Data
{
    public partial class ChoiceProvider
    {
        public ChoiceProvider()
        {
            CreateTable(nameof(ChoiceProvider));
        }

        internal DataTable SchemaTable
        {
            get { return Table; }
        }
    }

    public partial class CustomPropertyAccessor
    {
        public CustomPropertyAccessor()
        {
            CreateTable(nameof(CustomPropertyAccessor));
        }

        internal DataTable SchemaTable
        {
            get { return Table; }
        }
    }

    /// <summary>The task's run history (App.Models names it HistoryView): LoadFromXml reads the history file into the
    /// task's history table, where the task writes it (TaskBase.SaveHistory).</summary>
    public partial class ActivityReporter
    {
        private readonly Pelvera.DocKIT.TaskBase project;

        /// <summary>The task's history rows.</summary>
        public DataTable History
        {
            get { return project.TaskHistoryTable; }
        }

        public void LoadFromXml()
        {
            string folder = string.IsNullOrEmpty(project.HistoryPath) ? Pelvera.DMS.TaskManager.TaskHistoryFolderPath : project.HistoryPath;
            string path = Path.Combine(folder, "TaskHistory.xml");
            if (File.Exists(path))
            {
                project.TaskHistorySet.ReadXml(path);
            }
        }

        public void LoadFromFile()
        {
            LoadFromXml();
        }
    }
}
