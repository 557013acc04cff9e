namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// What the runner (TaskRunner) and the wizard's rule and column-mapping pages (027 FilterConditionsPage,
    /// ColumnMappingPage) read from a task beyond OldTaskSettings: the file rule settings as Rule and the folder
    /// rule settings, which OldTaskSettings keeps under Rule, as FolderRule; the content types given to documents
    /// and to folders; the permission mapping choices; the content source a run reads; the name of the settings file
    /// a run copies; and the re-import activity files chosen by the re-import filter. The rule, content-type and
    /// permission tables are saved and read with the task.
    /// </summary>
    public partial class TaskSettings
    {
        /// <summary>The name of the task's settings file (TaskBase.TaskSettingsFile).</summary>
        public const string TaskConfigName = "Details.XML";

        // Field initializers run before the base constructor, which builds the tables through GenerateStructure.
        private readonly MetadataRuleSettings _fileRule = new MetadataRuleSettings();
        private readonly DocumentContentType _documentContentType = new DocumentContentType();
        private readonly FolderContentType _folderContentType = new FolderContentType();
        private readonly PermissionsMappingOptions _permissionsMappingOptions = new PermissionsMappingOptions();

        /// <summary>The file rules: which files are imported and which metadata they get.</summary>
        public new MetadataRuleSettings Rule
        {
            get { return _fileRule; }
        }

        /// <summary>The folder rules.</summary>
        public FolderMetadataRuleSettings FolderRule
        {
            get { return base.Rule; }
        }

        public DocumentContentType DocumentContentType
        {
            get { return _documentContentType; }
        }

        public FolderContentType FolderContentType
        {
            get { return _folderContentType; }
        }

        /// <summary>How the source permissions are carried over (the wizard's permission pages, the runner's permission steps).</summary>
        public PermissionsMappingOptions PermissionsMappingOptions
        {
            get { return _permissionsMappingOptions; }
        }

        /// <summary>
        /// The file a run reads its items from: the runner sets it for each task type (the task's item list, a batch
        /// file or a metadata sheet), the activity viewer to the list it shows.
        /// </summary>
        public string ContentFileName { get; set; } = string.Empty;

        public string ContentSheetName { get; set; } = string.Empty;

        /// <summary>The content workbook as a run opens it when it is an Excel file (TaskRunner.LibraryProcess, InventoryProcess).</summary>
        public Pelvera.Windows.Application.Data.OpenXmlManager Manager { get; set; }

        /// <summary>The content file as a run opens it when it is text (TaskRunner.LibraryProcess opens both and closes them at the end).</summary>
        public System.IO.Stream Stream { get; set; }

        public System.IO.StreamReader Reader { get; set; }

        /// <summary>
        /// Checks the content file (and its sheet) that the run reads its items from. A text file (.csv, .txt) is
        /// checked by the program's own reader of delimited files, as the run pages it (TaskRunner.LibraryProcess), its header and
        /// first row then standing as the content page; a workbook goes through the OLE DB check.
        /// </summary>
        public bool IsValidContentTable()
        {
            long recordCount;
            string extension = System.IO.Path.GetExtension(ContentFileName ?? string.Empty).ToLowerInvariant();
            if (extension == ".csv" || extension == ".txt")
            {
                // Throws with the reader's message when the file is missing or has no header.
                DocumentTools.MetadataFileHelper.LoadMetadataTable(ContentFileName, ContentSheetName, true);
                ReadAsPage(1, 1);
                return true;
            }
            return IsValidMetadataTable(ContentFileName, ContentSheetName, out recordCount);
        }

        /// <summary>The earlier run's activity log as the re-import filter leaves it in the task's folder (027 ReImportFilter.Save).</summary>
        public string TaskSettingReimportActivityFile
        {
            get { return TaskSettingsFolderPath + "\\ReimportActivity.csv"; }
        }

        public string TaskSettingReimportErrorActivityFile
        {
            get { return TaskSettingsFolderPath + "\\ReimportErrorActivity.csv"; }
        }

        private void AddRunnerTables()
        {
            Dataset.Tables.Add(_fileRule.Table);
            Dataset.Tables.Add(_fileRule.Rules.Table);
            Dataset.Tables.Add(_documentContentType.Table);
            Dataset.Tables.Add(_folderContentType.Table);
            Dataset.Tables.Add(_permissionsMappingOptions.Table);
        }
    }
}
