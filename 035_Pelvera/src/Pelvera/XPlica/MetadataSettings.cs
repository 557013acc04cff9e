using System;
using System.Xml;
using System.Xml.Serialization;

namespace Pelvera.XPlica
{
    /// <summary>
    ///  MetadataSettings class
    /// </summary>
    [XmlTypeAttribute("MetadataSettings", Namespace = "http://schemas.example/XPlica2010/metadatasettings/")]
    public class MetadataSettings
    {
        /// <summary>
        /// Specifies Name constraints based on SharePoint/File System.
        /// </summary>
        [XmlAttribute]
        public NameOptions FileNameOption;
        /// <summary>
        /// Name constraints based on specified limits in the task.
        /// </summary>
        [XmlAttribute]
        public string FileName = "Name";
        /// <summary>
        /// Specifies alternate value for File Name.
        /// </summary>
        [XmlAttribute]
        public string AlternateFileName = "Destination Default";
        /// <summary>
        /// Specifies Name constraints based on SharePoint/File System.
        /// </summary>
        [XmlAttribute]
        public NameOptions FolderNameOption;
        /// <summary>
        /// Name constraints based on specified limits in the task.
        /// </summary>
        [XmlAttribute]
        public string FolderName = "Name";
        /// <summary>
        /// Specifies alternate value for Folder Name.
        /// </summary>
        [XmlAttribute]
        public string AlternateFolderName = "Destination Default";
        /// <summary>
        /// Specifies content type options from SharePoint.
        /// </summary>
        [XmlAttribute]
        public ContentTypeOptions FileContentTypeOption = ContentTypeOptions.FromSharePoint;
        /// <summary>
        /// Specified content type option.
        /// </summary>
        [XmlAttribute]
        public String FileContentType = "Content Type";
        /// <summary>
        /// Specifies content type options from SharePoint.
        /// </summary>
        [XmlAttribute]
        public ContentTypeOptions FolderContentTypeOption = ContentTypeOptions.FromSharePoint;
        /// <summary>
        /// Specified content type option.
        /// </summary>
        [XmlAttribute]
        public String FolderContentType = "Content Type";
        /// <summary>
        /// Specifies content approval status options from SharePoint.
        /// </summary>
        [XmlAttribute]
        public ContentApprovalStatusOptions FileContentApprovalStatus = ContentApprovalStatusOptions.SharePointColumn;
        /// <summary>
        /// Column name where approval status will be updated.
        /// </summary>
        [XmlAttribute]
        public string FileContentApprovalStatusColumnName = "Approval Status";
        /// <summary>
        /// Specifies approver comments options from SharePoint
        /// </summary>
        [XmlAttribute]
        public ApproverCommentOptions FileApproverCommentsOption = ApproverCommentOptions.FromSource;
        /// <summary>
        /// Column name where approver comments will be updated.
        /// </summary>
        [XmlAttribute]
        public string FileContentApprovalStatusComment = "Approver Comments";
        /// <summary>
        /// Specifies content approval status options from SharePoint.
        /// </summary>
        [XmlAttribute]
        public ContentApprovalStatusOptions FolderContentApprovalStatus = ContentApprovalStatusOptions.SharePointColumn;
        /// <summary>
        /// Column name where approval status will be updated.
        /// </summary>
        [XmlAttribute]
        public string FolderContentApprovalStatusColumnName = "Approval Status";
        /// <summary>
        /// Specifies approver comments options from SharePoint
        /// </summary>
        [XmlAttribute]
        public ApproverCommentOptions FolderApproverCommentsOption = ApproverCommentOptions.FromSource;
        /// <summary>
        /// Column name where approver comments will be updated.
        /// </summary>
        [XmlAttribute]
        public string FolderContentApprovalStatusComment = "Approver Comments";
        /// <summary>
        /// Specifies date options from SharePoint/File System.
        /// </summary>
        [XmlAttribute]
        public SystemDateUpdateOptions FolderCreatedDateOptions = SystemDateUpdateOptions.SharePointColumn;
        /// <summary>
        /// Value of the field where the date should be updated.
        /// </summary>
        [XmlAttribute]
        public string FolderCreatedDate = "Created";
        /// <summary>
        /// Specifies date options from SharePoint/File System.
        /// </summary>
        [XmlAttribute]
        public SystemDateUpdateOptions FolderModifiedDateOptions = SystemDateUpdateOptions.SharePointColumn;
        /// <summary>
        /// Value of the field where the date should be updated.
        /// </summary>
        [XmlAttribute]
        public string FolderModifiedDate = "Modified";
        /// <summary>
        /// Specifies date options from SharePoint/File System.
        /// </summary>
        [XmlAttribute]
        public SystemDateUpdateOptions FileCreatedDateOptions = SystemDateUpdateOptions.SharePointColumn;
        /// <summary>
        /// Value of the field where the date should be updated.
        /// </summary>
        [XmlAttribute]
        public string FileCreatedDate = "Created";
        /// <summary>
        /// Specifies date options from SharePoint/File System.
        /// </summary>
        [XmlAttribute]
        public SystemDateUpdateOptions FileModifiedDateOptions = SystemDateUpdateOptions.SharePointColumn;
        /// <summary>
        /// Value of the field where the date should be updated.
        /// </summary>
        [XmlAttribute]
        public string FileModifiedDate = "Modified";
        /// <summary>
        /// Specifies date options from SharePoint/File System.
        /// </summary>
        [XmlAttribute]
        public SystemDateUpdateOptions DiscussionBoardLastUpdatedDateOptions = SystemDateUpdateOptions.SharePointColumn;
        /// <summary>
        /// Value of the field where the date should be updated.
        /// </summary>
        [XmlAttribute]
        public string DiscussionBoardLastUpdatedDate = "Last Updated";
        /// <summary>
        /// Specifies System user options from SharePoint/File System.
        /// </summary>
        [XmlAttribute]
        public SystemUserUpdateOptions FolderCreatedByOptions = SystemUserUpdateOptions.SharePointColumn;
        /// <summary>
        /// Value of the field where the user should be updated.
        /// </summary>
        [XmlAttribute]
        public string FolderCreatedBy = "Created By";
        /// <summary>
        /// Specifies System user options from SharePoint/File System.
        /// </summary>
        [XmlAttribute]
        public SystemUserUpdateOptions FolderModifiedByOptions = SystemUserUpdateOptions.SharePointColumn;
        /// <summary>
        /// Value of the field where the user should be updated.
        /// </summary>
        [XmlAttribute]
        public string FolderModifiedBy = "Modified By";
        /// <summary>
        /// Specifies System user options from SharePoint/File System.
        /// </summary>
        [XmlAttribute]
        public SystemUserUpdateOptions FileCreatedByOptions = SystemUserUpdateOptions.SharePointColumn;
        /// <summary>
        /// Value of the field where the user should be updated.
        /// </summary>
        [XmlAttribute]
        public string FileCreatedBy = "Created By";
        /// <summary>
        /// Specifies System user options from SharePoint/File System
        /// </summary>
        [XmlAttribute]
        public SystemUserUpdateOptions FileModifiedByOptions = SystemUserUpdateOptions.SharePointColumn;
        /// <summary>
        /// Value of the field where the user should be updated.
        /// </summary>
        [XmlAttribute]
        public string FileModifiedBy = "Modified By";
        /// <summary>
        /// Specofies Check in comment options
        /// </summary>
        [XmlAttribute]
        public CheckInCommentOptions CheckInCommentOption = CheckInCommentOptions.FromSource;
        /// <summary>
        /// Value of the comments.
        /// </summary>
        [XmlAttribute]
        public string CheckInComments = "Check In Comment";

        /// <summary>
        /// Specifies alternate value for Document Created By.
        /// </summary>
        [XmlAttribute]
        public string AlternateFileCreatedBy = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Document Modified By.
        /// </summary>
        [XmlAttribute]
        public string AlternateFileModifiedBy = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Document Created Date.
        /// </summary>
        [XmlAttribute]
        public string AlternateFileCreatedDate = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Document Modified Date.
        /// </summary>
        [XmlAttribute]
        public string AlternateFileModifiedDate = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Folder Created By.
        /// </summary>
        [XmlAttribute]
        public string AlternateFolderCreatedBy = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Folder Modified By.
        /// </summary>
        [XmlAttribute]
        public string AlternateFolderModifiedBy = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Folder Created Date.
        /// </summary>
        [XmlAttribute]
        public string AlternateFolderCreatedDate = "Destination Default";
        /// <summary>
        /// Specifies alternate value for Folder Modified Date.
        /// </summary>
        [XmlAttribute]
        public string AlternateFolderModifiedDate = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Check In Comments.
        /// </summary>
        [XmlAttribute]
        public string AlternateCheckInComments = "Destination Default";

        /// <summary>
        /// Specifies alternate value for File Content Type.
        /// </summary>
        [XmlAttribute]
        public string AlternateFileContentType = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Folder Content Type.
        /// </summary>
        [XmlAttribute]
        public string AlternateFolderContentType = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Document Approval Status.
        /// </summary>
        [XmlAttribute]
        public string AlternateFileContentApprovalStatus = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Folder Approval Status.
        /// </summary>
        [XmlAttribute]
        public string AlternateFolderContentApprovalStatus = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Approver Comments for file.
        /// </summary>
        [XmlAttribute]
        public string AlternateFileContentApprovalStatusComment = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Approver Comments for folder.
        /// </summary>
        [XmlAttribute]
        public string AlternateFolderContentApprovalStatusComment = "Destination Default";

        /// <summary>
        /// Specifies alternate value for Discussion Board Last Modified Date.
        /// </summary>
        [XmlAttribute]
        public string AlternateDiscussionBoardLastUpdatedDate = "Destination Default";

        /// <summary>
        /// Selects which alternate-value slot applies to the folder created date. Because the field
        /// has no initializer, it defaults to the first member, FileCreatedBy, and not to a folder
        /// date, so callers must set it before relying on it.
        /// </summary>
        [XmlAttribute]
        public AlternatevlaueType AlternateFolderCreatedDateType;
        /// <summary>
        /// This field has no initializer either, so a folder modified date type that was never set
        /// deserializes as FileCreatedBy, the enum's first member.
        /// </summary>
        [XmlAttribute]
        public AlternatevlaueType AlternateFolderModifiedDateType;
        /// <summary>
        /// The Import flags default to false, unlike the option fields above that default to
        /// SharePointColumn. A settings file written before an attribute existed loads with that
        /// import switched off.
        /// </summary>
        [XmlAttribute]
        public bool ImportFileCreatedDate;
        /// <summary>
        /// This type field sits beside its Import flag. The serializer writes each as its own
        /// attribute and never checks that the pair agrees.
        /// </summary>
        [XmlAttribute]
        public AlternatevlaueType AlternateFileCreatedDateType;
        [XmlAttribute]
        public bool ImportFileModifiedDate;
        /// <summary>
        /// The misspelled field name becomes the XML attribute name. Renaming it would stop
        /// existing settings files from loading this value, which would fall back to FileCreatedBy.
        /// </summary>
        [XmlAttribute]
        public AlternatevlaueType AlternateFileModfiedDateType;
        /// <summary>
        /// Discussion boards get only a last updated date flag and have no matching alternate type
        /// field. The alternate text is held in AlternateDiscussionBoardLastUpdatedDate.
        /// </summary>
        [XmlAttribute]
        public bool ImportDiscussionBoardLastUpdatedDate;
        /// <summary>
        /// Users are paired the same way as dates: an Import flag that defaults to false, followed
        /// by an alternate type that defaults to FileCreatedBy.
        /// </summary>
        [XmlAttribute]
        public bool ImportFolderCreatedBy;
        [XmlAttribute]
        public AlternatevlaueType AlternateFolderCreatedByType;
        [XmlAttribute]
        public bool ImportFolderModifiedBy;
        [XmlAttribute]
        public AlternatevlaueType AlternateFolderModifiedByType;
        /// <summary>
        /// Every field here is written as an XML attribute, so the field names are the file format.
        /// Reordering fields is safe, but renaming a field breaks existing files.
        /// </summary>
        [XmlAttribute]
        public bool ImportFileCreatedBy;
        [XmlAttribute]
        public AlternatevlaueType AlternateFileCreatedByType;
        [XmlAttribute]
        public bool ImportFileModifiedBy;
        [XmlAttribute]
        public AlternatevlaueType AlternateFileModifiedByType;
        /// <summary>
        /// The folder date Import flags come last, after their type fields near the top of this
        /// group. The serializer matches attributes by name, not by position.
        /// </summary>
        [XmlAttribute]
        public bool ImportFolderCreatedDate;
        [XmlAttribute]
        public bool ImportFolderModifiedDate;
    }
}
