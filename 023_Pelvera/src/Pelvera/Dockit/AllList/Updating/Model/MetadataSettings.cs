/*
 * Gathers the content type, approver comment, system date and user, approval status, reference,
 * action and attachment choices for folders and files into one XML-serialized object, together
 * with a column list and column mappings. Folder and file settings sit side by side in matching
 * field sets. XmlSerializer creates the instance before it reads the XML, so each initializer
 * below is the value kept when a saved file lacks that attribute or element.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using Pelvera.DocKIT.Controls;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "MetadataSettings",
        Namespace = "http://schemas.docs.example/DocKIT2010/metadatasettings/")]
    public partial class MetadataSettings
    {
        [XmlAttribute]
        public ContentTypeOptions FolderContentTypeOption;

        [XmlAttribute]
        public ContentTypeOptions FileContentTypeOption;

        [XmlAttribute]
        public ApproverCommentOptions FolderApproverCommentsOption;

        [XmlAttribute]
        public ApproverCommentOptions FileApproverCommentsOption;

        /// <summary>
        /// Each system date and user column is described by three fields: an Import flag, a
        /// matching options enum next to it, and a string value in the group that starts at
        /// FolderCreatedDate.
        /// </summary>
        [XmlAttribute]
        public bool ImportFolderCreatedDate;

        [XmlAttribute]
        public SystemDateUpdateOptions FolderCreatedDateOptions;

        [XmlAttribute]
        public bool ImportFolderModifiedDate;

        [XmlAttribute]
        public SystemDateUpdateOptions FolderModifiedDateOptions;

        [XmlAttribute]
        public bool ImportFileCreatedDate;

        [XmlAttribute]
        public SystemDateUpdateOptions FileCreatedDateOptions;

        [XmlAttribute]
        public bool ImportFileModifiedDate;

        [XmlAttribute]
        public SystemDateUpdateOptions FileModifiedDateOptions;

        [XmlAttribute]
        public bool ImportFolderCreatedBy;

        [XmlAttribute]
        public SystemUserUpdateOptions FolderCreatedByOptions;

        [XmlAttribute]
        public bool ImportFolderModifiedBy;

        [XmlAttribute]
        public SystemUserUpdateOptions FolderModifiedByOptions;

        [XmlAttribute]
        public bool ImportFileCreatedBy;

        [XmlAttribute]
        public SystemUserUpdateOptions FileCreatedByOptions;

        [XmlAttribute]
        public bool ImportFileModifiedBy;

        [XmlAttribute]
        public SystemUserUpdateOptions FileModifiedByOptions;

        [XmlAttribute]
        public bool ReferenceOption;

        [XmlAttribute]
        public bool StandardActionOption;

        [XmlAttribute]
        public bool MixedActionOption;

        [XmlAttribute]
        public bool AttachmentOption;

        /// <summary>
        /// Copied from the static Settings.Settings value when the object is constructed. A new
        /// instance, or a loaded file without this attribute, therefore takes whatever the global
        /// setting holds at that moment, and later changes to the global setting do not carry over.
        /// </summary>
        [XmlAttribute]
        public Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType SystemUserIDQueryType = Pelvera.DocKIT.Settings.Settings.SystemUserIDQueryType;

        [XmlAttribute]
        public FailSafeActionType SystemUserFailSafeOptions = FailSafeActionType.UseDefault;

        [XmlAttribute]
        public string FolderContentType = "";

        [XmlAttribute]
        public string FileContentType = "";

        /// <summary>
        /// Both approval statuses start as Pending, while their column names and comments start
        /// empty.
        /// </summary>
        [XmlAttribute]
        public ContentApprovalStatusOptions FolderContentApprovalStatus = ContentApprovalStatusOptions.Pending;

        [XmlAttribute]
        public string FolderContentApprovalStatusColumnName = "";

        [XmlAttribute]
        public string FolderContentApprovalStatusComment = "";

        [XmlAttribute]
        public ContentApprovalStatusOptions FileContentApprovalStatus = ContentApprovalStatusOptions.Pending;

        [XmlAttribute]
        public string FileContentApprovalStatusColumnName = "";

        [XmlAttribute]
        public string FileContentApprovalStatusComment = "";

        /// <summary>
        /// These eight strings are the values for the date and user fields above, one per folder or
        /// file column, and each starts empty.
        /// </summary>
        [XmlAttribute]
        public string FolderCreatedDate = "";

        [XmlAttribute]
        public string FolderModifiedDate = "";

        [XmlAttribute]
        public string FileCreatedDate = "";

        [XmlAttribute]
        public string FileModifiedDate = "";

        [XmlAttribute]
        public string FolderCreatedBy = "";

        [XmlAttribute]
        public string FolderModifiedBy = "";

        [XmlAttribute]
        public string FileCreatedBy = "";

        [XmlAttribute]
        public string FileModifiedBy = "";

        [XmlAttribute]
        public string ReferenceColumn = "";

        [XmlAttribute]
        public string ActionColumn = "";

        /// <summary>
        /// Items and folders both default to CreateNew when no action is saved.
        /// </summary>
        [XmlAttribute]
        public ItemActionOptions ItemAction = ItemActionOptions.CreateNew;

        [XmlAttribute]
        public ItemActionOptions FolderAction = ItemActionOptions.CreateNew;

        [XmlAttribute]
        public string AttachmentColumn = "";

        /// <summary>
        /// Both of these flags default to true; every other bool field in this class starts false.
        /// </summary>
        [XmlAttribute]
        public bool CountAsError = true;

        [XmlAttribute]
        public bool DoesContinueWithWarnings = true;

        /// <summary>
        /// Serialized as a SharePointColumns element with one SharePointColumn element per string.
        /// The list starts empty, so a file without the element still loads as an empty list rather
        /// than null.
        /// </summary>
        [XmlArray("SharePointColumns")]
        [XmlArrayItem("SharePointColumn")]
        public List<string> Columns = new List<string>();

        /// <summary>
        /// Like SystemUserIDQueryType, taken from the global Settings.Settings value at
        /// construction and replaced only by a saved attribute.
        /// </summary>
        [XmlAttribute]
        public Pelvera.SharePoint.Remoting.FillInFieldAppendType AllowFillInSettings = Pelvera.DocKIT.Settings.Settings.FillInAppendType;

        [XmlAttribute]
        public bool AllowSP2010ListItemLastVersionSuppressUpdate;

        /// <summary>
        /// Saved as ColumMappings with ColumnMapping items. These element names are matched exactly
        /// on load, so changing them leaves mappings saved under the old names unread.
        /// </summary>
        [XmlArray("ColumMappings"), XmlArrayItem("ColumnMapping")]
        public List<ColumnMapping> columnMapping = new List<ColumnMapping>();
    }
}
