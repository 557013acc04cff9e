// The task's metadata and column-mapping choices as DocKIT's mapping settings (020's MappingSettings: MetadataSettings
// and ColumnMapping), missing from the first commit and written from their caller: TaskRunner.RunAndCancelTask (RunTask) builds the
// run's _mappingSettings from them, which the runner's steps read (system dates and users, approval status,
// content types, mapped columns).
using Pelvera.DocKIT.Controls;

namespace Pelvera.Dockit.Importing.Model
{
    public partial class TaskSettings
    {
        /// <summary>The task's metadata settings (content types, approval status, system dates and users, the date formats
        /// and the user lookup) as DocKIT's MetadataSettings.</summary>
        public MetadataSettings GetTaskMetadataSettings()
        {
            Metadata metadata = MappingMetadata;
            MetadataSettings settings = new MetadataSettings();
            // The task names no file or folder names: items keep their own (with no name and no alternate, the
            // runner's default naming, TaskRunner.MetadataRuleRows and FileImportConditions, takes the item's name).
            settings.AlternateFileName = string.Empty;
            settings.AlternateFolderName = string.Empty;
            settings.FileContentTypeOption = metadata.FileContentTypeOption;
            settings.FileContentType = metadata.FileContentType;
            settings.FolderContentTypeOption = metadata.FolderContentTypeOption;
            settings.FolderContentType = metadata.FolderContentType;
            settings.FileContentApprovalStatus = metadata.FileContentApprovalStatus;
            settings.FileContentApprovalStatusColumnName = metadata.FileContentApprovalStatusColumnName;
            settings.FileContentApprovalStatusComment = metadata.FileContentApprovalStatusComment;
            settings.FolderContentApprovalStatus = metadata.FolderContentApprovalStatus;
            settings.FolderContentApprovalStatusColumnName = metadata.FolderContentApprovalStatusColumnName;
            settings.FolderContentApprovalStatusComment = metadata.FolderContentApprovalStatusComment;
            settings.ImportFileCreatedDate = metadata.ImportFileCreatedDate;
            settings.FileCreatedDateOptions = metadata.FileCreatedDateOptions;
            settings.FileCreatedDate = metadata.FileCreatedDate;
            settings.ImportFileModifiedDate = metadata.ImportFileModifiedDate;
            settings.FileModifiedDateOptions = metadata.FileModifiedDateOptions;
            settings.FileModifiedDate = metadata.FileModifiedDate;
            settings.ImportFolderCreatedDate = metadata.ImportFolderCreatedDate;
            settings.FolderCreatedDateOptions = metadata.FolderCreatedDateOptions;
            settings.FolderCreatedDate = metadata.FolderCreatedDate;
            settings.ImportFolderModifiedDate = metadata.ImportFolderModifiedDate;
            settings.FolderModifiedDateOptions = metadata.FolderModifiedDateOptions;
            settings.FolderModifiedDate = metadata.FolderModifiedDate;
            settings.ImportFileCreatedBy = metadata.ImportFileCreatedBy;
            settings.FileCreatedByOptions = metadata.FileCreatedByOptions;
            settings.FileCreatedBy = metadata.FileCreatedBy;
            settings.ImportFileModifiedBy = metadata.ImportFileModifiedBy;
            settings.FileModifiedByOptions = metadata.FileModifiedByOptions;
            settings.FileModifiedBy = metadata.FileModifiedBy;
            settings.ImportFolderCreatedBy = metadata.ImportFolderCreatedBy;
            settings.FolderCreatedByOptions = metadata.FolderCreatedByOptions;
            settings.FolderCreatedBy = metadata.FolderCreatedBy;
            settings.ImportFolderModifiedBy = metadata.ImportFolderModifiedBy;
            settings.FolderModifiedByOptions = metadata.FolderModifiedByOptions;
            settings.FolderModifiedBy = metadata.FolderModifiedBy;
            return settings;
        }

        /// <summary>The task's column mapping: that of the mapping template the task names (a task without one maps no
        /// columns).</summary>
        public ColumnMapping GetTaskColumnMappingSettings()
        {
            return MappingSettings.LoadTemplate(MappingMetadata.TemplateName ?? string.Empty).ColumnMapping;
        }
    }
}
