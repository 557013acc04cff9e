// Members of the other version's settings tables and handlers that their callers use and the first commit does not
// hold (MetadataImport's SourceTable, QueryContext, ProfileSchema, SourceConnector and JobExporter; Export.Data's
// MetadataWriter, SummaryPropertyAccessor, StringTable and ColumnMappingSettings). A table keeps its values in the
// attribute columns of its own table (EditableRowBase.CreateTable/ReadValue/WriteValue), an unset value reads as its
// default. MetadataImport's ImportDocument and ExportJob are Export.Data's MetadataDataSet under other names: their
// source handler (SourceConnector, JobExporter) is MetadataDataSet's writer (MetadataWriter), their source table
// (SourceTable, ProfileSchema) its metadata row (DocumentMetadataRow: IsMetadataHidden, ElementName, ElementTitle).
using System.Data;
using System.IO;

namespace Export.Data
{
    /// <summary>
    /// The loader of a project's source: its details are kept as XML in the source's file (SourcePath; a file share
    /// project's metadata file in the task's folder). Sources that are not files (a library's url, a restructure
    /// element) have nothing to load or save.
    /// </summary>
    public partial class MetadataWriter
    {
        private readonly DataSet details = new DataSet(nameof(MetadataWriter));

        /// <summary>What was read from the source's file.</summary>
        public DataSet Details
        {
            get { return details; }
        }

        /// <summary>Reads the source's file when it exists; false when there is none.</summary>
        public bool LoadFromXml()
        {
            if (string.IsNullOrEmpty(SourcePath) || !File.Exists(SourcePath))
            {
                return false;
            }
            details.Clear();
            details.ReadXml(SourcePath);
            return true;
        }

        /// <summary>Writes the details to the source's file (its folder is created when missing).</summary>
        public bool Save()
        {
            if (string.IsNullOrEmpty(SourcePath))
            {
                return false;
            }
            string folder = Path.GetDirectoryName(SourcePath);
            if (!string.IsNullOrEmpty(folder) && !Directory.Exists(folder))
            {
                Directory.CreateDirectory(folder);
            }
            details.WriteXml(SourcePath);
            return true;
        }

        /// <summary>LoadFromXml under the name App.Models' ImportJob calls it by.</summary>
        public bool LoadFromFile()
        {
            return LoadFromXml();
        }
    }

    public partial class SummaryPropertyAccessor
    {
        public SummaryPropertyAccessor()
        {
            CreateTable(nameof(SummaryPropertyAccessor));
        }

        internal DataTable SchemaTable
        {
            get { return Table; }
        }
    }

    public partial class StringTable
    {
        internal DataTable SchemaTable
        {
            get { return Table; }
        }
    }

    public partial class ColumnMappingSettings
    {
        private ChoiceProvider extraChoices;

        /// <summary>The extra choices of the mapped columns (Extras), created on first use.</summary>
        protected ChoiceProvider ExtraChoices
        {
            get
            {
                if (extraChoices == null)
                {
                    extraChoices = new ChoiceProvider();
                }
                return extraChoices;
            }
        }
    }

    public partial class FileEntryTable
    {
        private readonly string settingsFilePath = string.Empty;
        private readonly string auxiliaryFilePath = string.Empty;

        /// <summary>The log of a task of App.Models' version, which also names the task's settings file and its
        /// auxiliary (intermediate metadata) file; the entries are read from filePath as with the two-part form.</summary>
        internal FileEntryTable(string type, string filePath, string settingsFilePath, string auxiliaryFilePath)
            : this(type, filePath)
        {
            this.settingsFilePath = settingsFilePath;
            this.auxiliaryFilePath = auxiliaryFilePath;
        }

        /// <summary>The task's settings file the log belongs to.</summary>
        public string SettingsFilePath
        {
            get { return settingsFilePath; }
        }

        /// <summary>The task's auxiliary metadata file.</summary>
        public string AuxiliaryFilePath
        {
            get { return auxiliaryFilePath; }
        }

        /// <summary>The log file the entries are read from (LoadFromXml).</summary>
        public string LogFilePath
        {
            get { return xmlFilePath; }
        }
    }

    public partial class MetadataDataSet
    {
        /// <summary>A file share project's metadata file, in the task's folder (the writer's source).</summary>
        public string GetMetadataFilePath()
        {
            return Path.Combine(TaskSettingsFolderPath, "Metadata.XML");
        }
    }
}

namespace MetadataImport
{
    /// <summary>The source handler of a working mode (ImportDocument.SourceHandler): the project's MetadataWriter, its
    /// server and user being the writer's source and title.</summary>
    public class SourceConnector : Export.Data.MetadataWriter
    {
        public SourceConnector(string workingMode) : base(workingMode)
        {
        }

        public string ProductionServer
        {
            get { return SourcePath; }
            set { SourcePath = value; }
        }

        public string ProductionServerUser
        {
            get { return SourceTitle; }
            set { SourceTitle = value; }
        }

        public bool LoadConfiguredDetails()
        {
            return LoadFromXml();
        }

        public bool SetDescription()
        {
            return Save();
        }
    }

    /// <summary>
    /// The export files of a working mode (ImportDocument.ExportHandler, ExportJob.OutputWriter): Export.Data's import log
    /// (FileEntryTable, ImportJob.ImportWriter) under these projects' names – the entries written to the task's list of
    /// items (DestinationSite = ExportPath, SetDescription = ExportToFile), read from its log file
    /// (LoadConfiguredDetails/LoadFromFile = LoadFromXml; ConfirmReportPath), its auxiliary file being the error report
    /// (ReportPathForManualUse, ErrorPath). A handler made for a working mode alone is handed neither file.
    /// </summary>
    public class ExportFileHandler : Export.Data.FileEntryTable
    {
        public ExportFileHandler(string workingMode) : base(workingMode, string.Empty, string.Empty, string.Empty)
        {
        }

        public string DestinationSite
        {
            get { return ExportPath; }
            set { ExportPath = value; }
        }

        public void SetDescription()
        {
            ExportToFile();
        }

        public bool LoadConfiguredDetails()
        {
            return LoadFromXml();
        }

        public string ConfirmReportPath
        {
            get { return LogFilePath; }
        }

        public string ReportPathForManualUse
        {
            get { return AuxiliaryFilePath; }
        }

        public string ErrorPath
        {
            get { return AuxiliaryFilePath; }
        }
    }

    /// <summary>ExportJob's exporter of a working mode: the same handler under ExportJob's names.</summary>
    public class JobExporter : Export.Data.MetadataWriter
    {
        public JobExporter(string workingMode) : base(workingMode)
        {
        }
    }

    /// <summary>The project's source: whether its site structure is fixed, and the environment server and user the
    /// handlers connect to; its stored files (Storage) and templates (Templates) are rows of their own tables joined on
    /// FileId.</summary>
    public partial class SourceTable
    {
        private readonly ItemTable storage;
        private readonly ItemTable templates;

        public SourceTable()
        {
            CreateTable(nameof(SourceTable), Resources.ResourceStrings.FileId(), typeof(int), nameof(HasFixedSiteStructure), typeof(bool),
                nameof(EnvironmentServerUrl), typeof(string), nameof(EnvironmentServerUser), typeof(string));
            DataColumn key = Table.Columns[Resources.ResourceStrings.FileId()];
            key.AutoIncrement = true;
            Table.PrimaryKey = new DataColumn[] { key };
            storage = new ItemTable(nameof(Storage));
            templates = new ItemTable(nameof(Templates));
        }

        public bool HasFixedSiteStructure
        {
            get { return ReadValue(nameof(HasFixedSiteStructure), false); }
            set { WriteValue(nameof(HasFixedSiteStructure), value, false); }
        }

        public string EnvironmentServerUrl
        {
            get { return ReadValue(nameof(EnvironmentServerUrl), ""); }
            set { WriteValue(nameof(EnvironmentServerUrl), value, ""); }
        }

        public string EnvironmentServerUser
        {
            get { return ReadValue(nameof(EnvironmentServerUser), ""); }
            set { WriteValue(nameof(EnvironmentServerUser), value, ""); }
        }

        public ItemTable Storage
        {
            get { return storage; }
        }

        public ItemTable Templates
        {
            get { return templates; }
        }

        /// <summary>Rows that belong to the source row (by its FileId).</summary>
        public class ItemTable : Evaluation.RecordBase
        {
            internal ItemTable(string tableName)
            {
                CreateTable(tableName, Resources.ResourceStrings.FileId(), typeof(int));
            }
        }
    }

    /// <summary>The project's queries and their details (Details; ExportJob's name InnerTable).</summary>
    public partial class QueryContext
    {
        private readonly DetailTable details;

        public QueryContext()
        {
            CreateTable(nameof(QueryContext));
            details = new DetailTable();
        }

        public DataTable InnerTable
        {
            get { return Table; }
        }

        public DetailTable Details
        {
            get { return details; }
        }

        public class DetailTable : Evaluation.RecordBase
        {
            internal DetailTable()
            {
                CreateTable(nameof(QueryContext) + nameof(Details));
            }

            public DataTable InnerTable
            {
                get { return Table; }
            }
        }
    }
}

namespace a
{
    /// <summary>ExportJob's source table: whether the site structure is fixed (S3WTtZ; SourceTable's HasFixedSiteStructure).</summary>
    public partial class ProfileSchema
    {
        public ProfileSchema()
        {
            CreateTable(nameof(ProfileSchema), nameof(S3WTtZ), typeof(bool));
        }

        public DataTable InnerTable
        {
            get { return Table; }
        }

        public bool S3WTtZ
        {
            get { return ReadValue(nameof(S3WTtZ), false); }
            set { WriteValue(nameof(S3WTtZ), value, false); }
        }
    }
}
