using System.Collections.Generic;

namespace Pelvera.DMS.Controls
{
    // The shared mapping model that the list updater's TaskSettings converts its column mappings to
    // and from: how each system column (name, dates, users, content type, comments, approval) gets
    // its value, and the plain column-to-column mappings.
    public enum MetadataNameOptions { None, Default, Specific, SpecificColumn, Function, CustomProperties }
    // UseDefault, UseUpdateTime, UseSpecified(Date|User): the names 022's metadata options dialog (MetadataOptionsDialog)
    // gives these options; the approval statuses it stores as the status option are the last five members there.
    // 027's metadata column-mapping page (Wizard/Pages/ColumnMappingPage, GetDefaultValues) names the options of these four sets
    // by the source group it reads a saved option as: none (Blank, Previous), a metadata column, a fixed value, a function, a
    // custom property. 022's App/FieldMapping/ColumnMappingView names the same groups DefaultBlank, MetadataFile, FileProperties.
    public enum MetadataSystemDateUpdateOptions { None, CurrentSystemDateTime, Specific, SpecificColumn, Function, CustomProperties,
        UseDefault = None, UseUpdateTime = CurrentSystemDateTime, UseSpecifiedDate = Specific,
        Blank = None, Previous = CurrentSystemDateTime, UseFolderImportDate = SpecificColumn, UseFolderCreationDate = Specific,
        UseFolderUpdationDate = Function, UseFolderCreationDateTime = CustomProperties,
        DefaultBlank = None, MetadataFile = SpecificColumn, FileProperties = CurrentSystemDateTime,
        // The item's or folder's own dates, which the list updater engine (TaskRunnerCore.ItemFunctionValuesAndDates, .FolderSystemDates) keeps.
        SourceCreatedDateTime = 6, SourceLastModifiedDateTime = 7 }
    public enum MetadataSystemUserUpdateOptions { None, CurrentContributor, Specific, SpecificColumn, Function, CustomProperties,
        UseDefault = None, UseSpecifiedUser = Specific,
        Blank = None, Previous = CurrentContributor, UseFolderCreatedBy = SpecificColumn, UseFolderCheckedOutBy = Specific,
        UseFolderModifiedBy = Function, UseCustomProperty = CustomProperties,
        DefaultBlank = None, MetadataFile = SpecificColumn, FileProperties = CurrentContributor,
        // The item's or folder's own users, which the list updater engine (TaskRunnerCore.ItemUsersAndContentType, .FolderUsersAndContentType) keeps.
        SourceCreated = 6, SourceModified = 7 }
    // Same values as Pelvera.DocKIT.Controls.ContentTypeOptions, which the task's own metadata settings keep.
    public enum MetadataContentTypeOptions { None = 0, Specific = 1, CustomProperties = 2, SpecificColumn = 3, Function = 4, Default = 5,
        UseDefault = Default, UseSpecified = Specific,
        Blank = None, Previous = Default, UseDocumentLibraryDefault = SpecificColumn, UseFolderLibraryDefault = Specific,
        UseSpecificContentType = Function, UseCustomProperty = CustomProperties,
        DefaultBlank = None, MetadataFile = SpecificColumn, FileProperties = Default,
        // The source item's own content type, which the list updater engine (TaskRunnerCore.ItemUsersAndContentType) keeps.
        SourceContentType = 6 }
    public enum MetadataCheckInCommentOptions { None, Default, Specific, SpecificColumn, Function, CustomProperties, IncludeMetadataCheckInComments,
        Blank = None, Previous = Default, UseTitle = SpecificColumn, UseComment = Specific, UseBoth = Function,
        UseCustomProperty = CustomProperties,
        DefaultBlank = None, MetadataFile = SpecificColumn, FileProperties = Default }
    public enum MetadataApproverCommentOptions { None, Default, Specific, SpecificColumn, Function, CustomProperties,
        UseSpecified = Specific }
    public enum MetadataContentApprovalStatusOptions { None, Default, Specific, SpecificColumn, Function, CustomProperties, DoNothing,
        UseDefault = Default, Approved = 7, Rejected = 8, Pending = 9, Draft = 10, Scheduled = 11 }
    public enum AlternatevlaueType { User, Profile }

    public class MetadataSettings
    {
        public MetadataNameOptions FileNameOption, FolderNameOption;
        public string FileName = "", FolderName = "", AlternateFileName = "", AlternateFolderName = "";
        public MetadataSystemDateUpdateOptions FileCreatedDateOptions, FolderCreatedDateOptions, FileModifiedDateOptions, FolderModifiedDateOptions;
        public string FileCreatedDate = "", FolderCreatedDate = "", FileModifiedDate = "", FolderModifiedDate = "";
        public string AlternateFileCreatedDate = "", AlternateFolderCreatedDate = "", AlternateFileModifiedDate = "", AlternateFolderModifiedDate = "";
        public bool ImportFileCreatedDate, ImportFolderCreatedDate, ImportFileModifiedDate, ImportFolderModifiedDate;
        public MetadataSystemUserUpdateOptions FileCreatedByOptions, FolderCreatedByOptions, FileModifiedByOptions, FolderModifiedByOptions;
        public string FileCreatedBy = "", FolderCreatedBy = "", FileModifiedBy = "", FolderModifiedBy = "";
        public string AlternateFileCreatedBy = "", AlternateFolderCreatedBy = "", AlternateFileModifiedBy = "", AlternateFolderModifiedBy = "";
        public AlternatevlaueType AlternateFileCreatedByType, AlternateFolderCreatedByType, AlternateFileModifiedByType, AlternateFolderModifiedByType;
        public bool ImportFileCreatedBy, ImportFolderCreatedBy, ImportFileModifiedBy, ImportFolderModifiedBy;
        public MetadataContentTypeOptions FileContentTypeOption, FolderContentTypeOption;
        public string FileContentType = "", FolderContentType = "", AlternateFileContentType = "", AlternateFolderContentType = "";
        public MetadataContentApprovalStatusOptions FileContentApprovalStatus, FolderContentApprovalStatus;
        public string FileContentApprovalStatusColumnName = "", FolderContentApprovalStatusColumnName = "";
        public string AlternateFileContentApprovalStatus = "", AlternateFolderContentApprovalStatus = "";
        public MetadataApproverCommentOptions FileApproverCommentsOption, FolderApproverCommentsOption;
        public string FileContentApprovalStatusComment = "", FolderContentApprovalStatusComment = "";
        public string AlternateFileContentApprovalStatusComment = "", AlternateFolderContentApprovalStatusComment = "";
        public MetadataCheckInCommentOptions CheckInCommentOption;
        public string CheckInComments = "", AlternateCheckInComments = "";
    }

    public class MappingColumns
    {
        public string Destination, type, Source, DefaultValue;

        public MappingColumns()
        {
        }

        public MappingColumns(string destination, string type, string source, string defaultValue)
        {
            Destination = destination;
            this.type = type;
            Source = source;
            DefaultValue = defaultValue;
        }

        /// <summary>The task upgrader builds its rows as Pelvera.DocKIT.Controls.MappingColumns; they carry the same four values.</summary>
        public static implicit operator MappingColumns(Pelvera.DocKIT.Controls.MappingColumns column)
        {
            return column == null ? null : new MappingColumns(column.Destination, column.type, column.Source, column.DefaultValue);
        }
    }

    public class ColumnMapping
    {
        public List<MappingColumns> Columns = new List<MappingColumns>();
    }

    /// <summary>
    /// A column mapping template, stored as a file of its own under the column mapping templates folder
    /// (Pelvera.DocKIT.MappingBase.MappingSettingsFile) and named by the task that uses it.
    /// </summary>
    public partial class MappingSettings : Pelvera.DocKIT.MappingBase
    {
        public MetadataSettings MetadataSettings = new MetadataSettings();
        public ColumnMapping ColumnMapping = new ColumnMapping();

        public MappingSettings()
            : base("")
        {
        }

        internal MappingSettings(string templateName)
            : base(templateName)
        {
        }

        /// <summary>True when the last CreateInstance loaded a template that was saved before.</summary>
        [System.Xml.Serialization.XmlIgnore]
        public static bool IsSavedExistingTemplate { get; set; }

        /// <summary>
        /// Loads the saved template of that name when it exists; otherwise a new, empty template with that
        /// name. This product keeps one template store, so the online-template flag picks no other folder.
        /// </summary>
        public static MappingSettings CreateInstance(string templateName, bool isO365Template)
        {
            MappingSettings settings;
            if (!string.IsNullOrEmpty(templateName) && System.IO.File.Exists(GetTemplateFile(templateName)))
            {
                settings = Pelvera.Windows.Application.Data.XmlSerializationManager<MappingSettings>.Deserialize(GetTemplateFile(templateName));
                settings.TemplateName = templateName;
                IsSavedExistingTemplate = true;
            }
            else
            {
                settings = new MappingSettings(templateName);
                IsSavedExistingTemplate = false;
            }
            return settings;
        }

        public void Save()
        {
            Pelvera.Windows.Application.Data.XmlSerializationManager<MappingSettings>.Serialize(this, MappingSettingsFile);
        }

        /// <summary>The mapping type as the task stores it: the column's own type text.</summary>
        public static string GetCustomMappingValue(string type)
        {
            return type;
        }
    }
}
