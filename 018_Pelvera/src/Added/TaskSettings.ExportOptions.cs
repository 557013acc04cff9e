// What 039's export option pages (App/Export/Ui) read and write on the task settings and no member holds, in the
// plainest form the pages take them (their other version keeps them in 035's MetadataSettings, with its defaults):
// - TaskSettings.SiteId: the id of the task's site, which the check-in options page offers as a macro value (empty
//   where the task has none); TaskSettings.Type: the task's type (TaskBase.TaskType) as the date options page reads it;
// - MetadataSettings: the system dates (date options page), the system users (system users page), the content approval
//   status (content approval page) and the content types (content type page) of folders and files, each with its
//   option and its value or column.
using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    public partial class TaskSettings
    {
        [XmlIgnore]
        public string SiteId { get; set; } = string.Empty;

        [XmlIgnore]
        public string Type
        {
            get { return TaskType; }
            set { TaskType = value; }
        }
    }

    public partial class MetadataSettings
    {
        [XmlAttribute] public bool ImportFolderCreatedDate;
        [XmlAttribute] public SystemDateUpdateOptions FolderCreatedDateOptions = SystemDateUpdateOptions.SharePointColumn;
        [XmlAttribute] public string FolderCreatedDate = "Created";
        [XmlAttribute] public bool ImportFolderModifiedDate;
        [XmlAttribute] public SystemDateUpdateOptions FolderModifiedDateOptions = SystemDateUpdateOptions.SharePointColumn;
        [XmlAttribute] public string FolderModifiedDate = "Modified";
        [XmlAttribute] public bool ImportFileCreatedDate;
        [XmlAttribute] public SystemDateUpdateOptions FileCreatedDateOptions = SystemDateUpdateOptions.SharePointColumn;
        [XmlAttribute] public string FileCreatedDate = "Created";
        [XmlAttribute] public bool ImportFileModifiedDate;
        [XmlAttribute] public SystemDateUpdateOptions FileModifiedDateOptions = SystemDateUpdateOptions.SharePointColumn;
        [XmlAttribute] public string FileModifiedDate = "Modified";
        [XmlAttribute] public bool ImportDiscussionBoardLastUpdatedDate;
        [XmlAttribute] public SystemDateUpdateOptions DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.SharePointColumn;
        [XmlAttribute] public string DiscussionBoardLastUpdatedDate = "Last Updated";

        [XmlAttribute] public bool ImportFolderCreatedBy;
        [XmlAttribute] public SystemUserUpdateOptions FolderCreatedByOptions = SystemUserUpdateOptions.SharePointColumn;
        [XmlAttribute] public string FolderCreatedBy = "Created By";
        [XmlAttribute] public bool ImportFolderModifiedBy;
        [XmlAttribute] public SystemUserUpdateOptions FolderModifiedByOptions = SystemUserUpdateOptions.SharePointColumn;
        [XmlAttribute] public string FolderModifiedBy = "Modified By";
        [XmlAttribute] public bool ImportFileCreatedBy;
        [XmlAttribute] public SystemUserUpdateOptions FileCreatedByOptions = SystemUserUpdateOptions.SharePointColumn;
        [XmlAttribute] public string FileCreatedBy = "Created By";
        [XmlAttribute] public bool ImportFileModifiedBy;
        [XmlAttribute] public SystemUserUpdateOptions FileModifiedByOptions = SystemUserUpdateOptions.SharePointColumn;
        [XmlAttribute] public string FileModifiedBy = "Modified By";

        [XmlAttribute] public ContentApprovalStatusOptions FolderContentApprovalStatus = ContentApprovalStatusOptions.NoChange;
        [XmlAttribute] public string FolderContentApprovalStatusColumnName = "Approval Status";
        [XmlAttribute] public string FolderContentApprovalStatusComment = "Approver Comments";
        [XmlAttribute] public ContentApprovalStatusOptions FileContentApprovalStatus = ContentApprovalStatusOptions.NoChange;
        [XmlAttribute] public string FileContentApprovalStatusColumnName = "Approval Status";
        [XmlAttribute] public string FileContentApprovalStatusComment = "Approver Comments";

        [XmlAttribute] public ContentTypeOptions FolderContentTypeOption = ContentTypeOptions.FromSharePoint;
        [XmlAttribute] public string FolderContentType = "Content Type";
        [XmlAttribute] public ContentTypeOptions FileContentTypeOption = ContentTypeOptions.FromSharePoint;
        [XmlAttribute] public string FileContentType = "Content Type";
    }
}
