using System.Collections.Generic;

namespace Pelvera.DMS.Controls
{
    // The shared mapping model that the list updater's TaskSettings converts its column mappings to
    // and from: how each system column (name, dates, users, content type, comments, approval) gets
    // its value, and the plain column-to-column mappings.
    public enum MetadataNameOptions { None, Default, Specific, SpecificColumn, Function, CustomProperties }
    public enum MetadataSystemDateUpdateOptions { None, CurrentSystemDateTime, Specific, SpecificColumn, Function, CustomProperties }
    public enum MetadataSystemUserUpdateOptions { None, CurrentContributor, Specific, SpecificColumn, Function, CustomProperties }
    // Same values as Pelvera.DocKIT.Controls.ContentTypeOptions, which the task's own metadata settings keep.
    public enum MetadataContentTypeOptions { None = 0, Specific = 1, CustomProperties = 2, SpecificColumn = 3, Function = 4, Default = 5 }
    public enum MetadataCheckInCommentOptions { None, Default, Specific, SpecificColumn, Function, CustomProperties }
    public enum MetadataApproverCommentOptions { None, Default, Specific, SpecificColumn, Function, CustomProperties }
    public enum MetadataContentApprovalStatusOptions { None, Default, Specific, SpecificColumn, Function, CustomProperties }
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

        public MappingColumns(string destination, string type, string source, string defaultValue)
        {
            Destination = destination;
            this.type = type;
            Source = source;
            DefaultValue = defaultValue;
        }
    }

    public class ColumnMapping
    {
        public List<MappingColumns> Columns = new List<MappingColumns>();
    }

    public class MappingSettings
    {
        public MetadataSettings MetadataSettings = new MetadataSettings();
        public ColumnMapping ColumnMapping = new ColumnMapping();

        /// <summary>The mapping type as the task stores it: the column's own type text.</summary>
        public static string GetCustomMappingValue(string type)
        {
            return type;
        }
    }
}
