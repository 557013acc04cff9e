/*
 * Holds the metadata mapping choices for files and folders as public fields, which XmlSerializer
 * writes as attributes of one element. Each setting is a group of a text value, an option enum and
 * an alternate text that starts as a fixed literal. The date and user groups add an Import flag,
 * and the user groups also add a type enum. The class only stores these values; none of its code
 * reads or checks them.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Xml.Serialization;
using System.Resources;

namespace Pelvera.DocKIT.Controls
{
    /// <summary>
    /// The XML type name and namespace given here are part of the serialized form; changing either
    /// breaks the match with XML written under the current values.
    /// </summary>
    [XmlTypeAttribute("MetadataSettings", Namespace = "http://schemas.docutool.example/DocKIT2010/metadatasettings/")]
    public class MetadataSettings
    {
        #region File / Folder Name

        /// <summary>
        /// XmlAttribute writes each public field as an attribute named after the field, so renaming
        /// a field also renames its attribute, and stored values would no longer load into it.
        /// </summary>
        [XmlAttributeAttribute]
        public string FileName = string.Empty;
				
        /// <summary>
        /// An enum field with no initializer starts at the enum's zero value, and XmlSerializer
        /// writes enum values by member name.
        /// </summary>
        [XmlAttributeAttribute]
        public NameOptions FileNameOption;
        /// <summary>
        /// Field initializers run before XmlSerializer applies attributes, so an attribute missing
        /// from the XML leaves this default text in place.
        /// </summary>
        [XmlAttributeAttribute]
        public string AlternateFileName = "SharePoint Default";

        /// <summary>
        /// Folder name fields follow the same value, option and alternate pattern, with the same
        /// defaults.
        /// </summary>
        [XmlAttributeAttribute]
        public string FolderName = string.Empty;

        [XmlAttributeAttribute]
        public NameOptions FolderNameOption;
        [XmlAttributeAttribute]
        public string AlternateFolderName = "SharePoint Default";

        #endregion

        #region Content Type

        [XmlAttributeAttribute]
        public string FileContentType = string.Empty;

        [XmlAttributeAttribute]
        public ContentTypeOptions FileContentTypeOption;

        [XmlAttributeAttribute]
        public string AlternateFileContentType = "SharePoint Default";

        [XmlAttributeAttribute]
        public string FolderContentType = string.Empty;

        [XmlAttributeAttribute]
        public ContentTypeOptions FolderContentTypeOption;

        [XmlAttributeAttribute]
        public string AlternateFolderContentType = "SharePoint Default";

        #endregion

        #region Content Approver Status/Comment

        /// <summary>
        /// Each approval group, for files and for folders, adds a column name field beside the
        /// option enum, plus a status text, a comment and alternates for both.
        /// </summary>
        [XmlAttributeAttribute]
        public ApproverCommentOptions FileApproverCommentsOption;

        /// <summary>
        /// Set explicitly to None, while the other option enums keep their zero value.
        /// </summary>
        [XmlAttributeAttribute]
        public ContentApprovalStatusOptions FileContentApprovalStatus = ContentApprovalStatusOptions.None;

        [XmlAttributeAttribute]
        public string FileContentApprovalStatusColumnName = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFileContentApprovalStatus = "SharePoint Default";

        [XmlAttributeAttribute]
        public string FileContentApprovalStatusComment = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFileContentApprovalStatusComment = "SharePoint Default";

        [XmlAttributeAttribute]
        public ApproverCommentOptions FolderApproverCommentsOption;

        [XmlAttributeAttribute]
        public ContentApprovalStatusOptions FolderContentApprovalStatus = ContentApprovalStatusOptions.None;

        [XmlAttributeAttribute]
        public string FolderContentApprovalStatusColumnName = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFolderContentApprovalStatus = "SharePoint Default";

        [XmlAttributeAttribute]
        public string FolderContentApprovalStatusComment = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFolderContentApprovalStatusComment = "SharePoint Default";

        #endregion

        #region Folder Created Date
        /// <summary>
        /// Import flags start false; each date group pairs its flag with a value, an alternate text
        /// and an options enum.
        /// </summary>
        [XmlAttributeAttribute]
        public bool ImportFolderCreatedDate = false;

        [XmlAttributeAttribute]
        public string FolderCreatedDate = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFolderCreatedDate = "SharePoint Default";

        [XmlAttributeAttribute]
        public SystemDateUpdateOptions FolderCreatedDateOptions;
        #endregion

        #region Folder Modified Date

        [XmlAttributeAttribute]
        public bool ImportFolderModifiedDate = false;

        [XmlAttributeAttribute]
        public string FolderModifiedDate = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFolderModifiedDate = "SharePoint Default";

        [XmlAttributeAttribute]
        public SystemDateUpdateOptions FolderModifiedDateOptions;
        #endregion

        #region File Created Date

        [XmlAttributeAttribute]
        public bool ImportFileCreatedDate = false;

        [XmlAttributeAttribute]
        public string FileCreatedDate = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFileCreatedDate = "SharePoint Default";

        [XmlAttributeAttribute]
        public SystemDateUpdateOptions FileCreatedDateOptions;
        #endregion

        #region File Modified Date

        [XmlAttributeAttribute]
        public bool ImportFileModifiedDate = false;

        [XmlAttributeAttribute]
        public string FileModifiedDate = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFileModifiedDate = "SharePoint Default";

        [XmlAttributeAttribute]
        public SystemDateUpdateOptions FileModifiedDateOptions;
        #endregion

        #region Folder Created By

        [XmlAttributeAttribute]
        public bool ImportFolderCreatedBy = false;

        [XmlAttributeAttribute]
        public string FolderCreatedBy = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFolderCreatedBy = "SharePoint Default";

        [XmlAttributeAttribute]
        public SystemUserUpdateOptions FolderCreatedByOptions;

        /// <summary>
        /// AlternatevlaueType fields appear only in the four user groups, each next to the
        /// alternate user text.
        /// </summary>
        [XmlAttributeAttribute]
        public AlternatevlaueType AlternateFolderCreatedByType;
        #endregion

        #region Folder Modified By

        [XmlAttributeAttribute]
        public bool ImportFolderModifiedBy = false;

        [XmlAttributeAttribute]
        public string FolderModifiedBy = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFolderModifiedBy = "SharePoint Default";

        [XmlAttributeAttribute]
        public SystemUserUpdateOptions FolderModifiedByOptions;

        [XmlAttributeAttribute]
        public AlternatevlaueType AlternateFolderModifiedByType;
        #endregion

        #region File Created By

        [XmlAttributeAttribute]
        public bool ImportFileCreatedBy = false;

        [XmlAttributeAttribute]
        public string FileCreatedBy = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFileCreatedBy = "SharePoint Default";

        [XmlAttributeAttribute]
        public SystemUserUpdateOptions FileCreatedByOptions;

        [XmlAttributeAttribute]
        public AlternatevlaueType AlternateFileCreatedByType;
        #endregion

        #region File Modified By

        [XmlAttributeAttribute]
        public bool ImportFileModifiedBy = false;

        [XmlAttributeAttribute]
        public string FileModifiedBy = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateFileModifiedBy = "SharePoint Default";

        [XmlAttributeAttribute]
        public SystemUserUpdateOptions FileModifiedByOptions;

        [XmlAttributeAttribute]
        public AlternatevlaueType AlternateFileModifiedByType;
        #endregion

        #region Check In Comments
        /// <summary>
        /// Check-in comments use the value, option and alternate pattern with no Import flag.
        /// </summary>
        [XmlAttributeAttribute]
        public CheckInCommentOptions CheckInCommentOption;

        [XmlAttributeAttribute]
        public string CheckInComments = string.Empty;

        [XmlAttributeAttribute]
        public string AlternateCheckInComments = "SharePoint Default";
        #endregion
    }
}
