/*
 * Holds import metadata settings as one XML-serializable record of public fields. XmlSerializer
 * maps each field to an XML attribute, except Columns, which becomes a wrapped element list.
 * Deserialization runs the field initializers first and then overwrites only what the document
 * contains, so the initializers act as defaults for missing attributes. Most settings come in
 * pairs: an on/off flag or enum option that decides whether to act, and a string naming the value
 * or column to use.
 */
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.DocKIT.Controls;
using Pelvera.DocKIT.AllList.Updating.Model;

namespace Pelvera.Dockit.AllList.Updating.Model
{
    /// <summary>
    /// The XML type name is MetadataSettings, not the class name, so documents written under that
    /// name and namespace bind to this class.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute("MetadataSettings", Namespace="http://schemas.example/Dockit2010/metadatasettings/")]
    public class OldMetadataSettings
    {
        #region FIELDS


        /// <summary>
        /// No initializer, so an absent attribute leaves the enum's zero value; FolderContentType
        /// and FileContentType hold the matching content type names.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public ContentTypeOptions FolderContentTypeOption;

        [System.Xml.Serialization.XmlAttribute]
        public ContentTypeOptions FileContentTypeOption;

        [System.Xml.Serialization.XmlAttribute]
        public ApproverCommentOptions FolderApproverCommentsOption;
        [System.Xml.Serialization.XmlAttribute]
        public ApproverCommentOptions FileApproverCommentsOption;

        /// <summary>
        /// Each Import flag pairs with the Options field below it and with the same-named string in
        /// the STRING region, such as ImportFolderCreatedDate with FolderCreatedDateOptions and
        /// FolderCreatedDate; absent flags deserialize as false.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public bool ImportFolderCreatedDate;
        [System.Xml.Serialization.XmlAttribute]
        public SystemDateUpdateOptions FolderCreatedDateOptions;

        [System.Xml.Serialization.XmlAttribute]
        public bool ImportFolderModifiedDate;
        [System.Xml.Serialization.XmlAttribute]
        public SystemDateUpdateOptions FolderModifiedDateOptions;

        [System.Xml.Serialization.XmlAttribute]
        public bool ImportFileCreatedDate;
        [System.Xml.Serialization.XmlAttribute]
        public SystemDateUpdateOptions FileCreatedDateOptions;

        [System.Xml.Serialization.XmlAttribute]
        public bool ImportFileModifiedDate;
        [System.Xml.Serialization.XmlAttribute]
        public SystemDateUpdateOptions FileModifiedDateOptions;


        /// <summary>
        /// Same flag/options/string pattern as the dates, using SystemUserUpdateOptions for user
        /// fields.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public bool ImportFolderCreatedBy;
        [System.Xml.Serialization.XmlAttribute]
        public SystemUserUpdateOptions FolderCreatedByOptions;

        [System.Xml.Serialization.XmlAttribute]
        public bool ImportFolderModifiedBy;
        [System.Xml.Serialization.XmlAttribute]
        public SystemUserUpdateOptions FolderModifiedByOptions;

        [System.Xml.Serialization.XmlAttribute]
        public bool ImportFileCreatedBy;
        [System.Xml.Serialization.XmlAttribute]
        public SystemUserUpdateOptions FileCreatedByOptions;

        [System.Xml.Serialization.XmlAttribute]
        public bool ImportFileModifiedBy;
        [System.Xml.Serialization.XmlAttribute]
        public SystemUserUpdateOptions FileModifiedByOptions;

        /// <summary>
        /// These four flags pair with ReferenceColumn, ActionColumn (together with ItemAction and
        /// FolderAction) and AttachmentColumn; all four default to false.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public bool ReferenceOption;
        [System.Xml.Serialization.XmlAttribute]
        public bool StandardActionOption;
        [System.Xml.Serialization.XmlAttribute]
        public bool MixedActionOption;
        [System.Xml.Serialization.XmlAttribute]
        public bool AttachmentOption;

        /// <summary>
        /// Unlike the fields above, these two carry explicit defaults that apply when the attribute
        /// is absent.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public UserIDQueryType SystemUserIDQueryType = UserIDQueryType.UseEmail;
        [System.Xml.Serialization.XmlAttribute]
        public FailSafeActionType SystemUserFailSafeOptions = FailSafeActionType.UseDefault;

        /// <summary>
        /// Off unless the document sets it to true.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public bool AllowSP2010ListItemLastVersionSuppressUpdate = false;
        
        #endregion

        #region STRING

        /// <summary>
        /// String fields start as empty rather than null, so code reading a deserialized instance
        /// gets "" for any attribute the XML omits.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public string FolderContentType = "";
        [System.Xml.Serialization.XmlAttribute]
        public string FileContentType = "";

        /// <summary>
        /// Approval status is an enum defaulting to DoNotUpdate; the column name and comment
        /// strings beside it stay empty unless set.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public ContentApprovalStatusOptions FolderContentApprovalStatus = ContentApprovalStatusOptions.DoNotUpdate;
        [System.Xml.Serialization.XmlAttribute]
        public string FolderContentApprovalStatusColumnName = "";

        [System.Xml.Serialization.XmlAttribute]
        public string FolderContentApprovalStatusComment = "";

        [System.Xml.Serialization.XmlAttribute]
        public ContentApprovalStatusOptions FileContentApprovalStatus = ContentApprovalStatusOptions.DoNotUpdate;
        [System.Xml.Serialization.XmlAttribute]
        public string FileContentApprovalStatusColumnName = "";
        [System.Xml.Serialization.XmlAttribute]
        public string FileContentApprovalStatusComment = "";

        /// <summary>
        /// Values used by the date flags and options earlier in the class.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public string FolderCreatedDate = "";
        [System.Xml.Serialization.XmlAttribute]
        public string FolderModifiedDate = "";
        [System.Xml.Serialization.XmlAttribute]
        public string FileCreatedDate = "";
        [System.Xml.Serialization.XmlAttribute]
        public string FileModifiedDate = "";

        /// <summary>
        /// Values used by the user flags and options earlier in the class.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public string FolderCreatedBy = "";
        [System.Xml.Serialization.XmlAttribute]
        public string FolderModifiedBy = "";
        [System.Xml.Serialization.XmlAttribute]
        public string FileCreatedBy = "";
        [System.Xml.Serialization.XmlAttribute]
        public string FileModifiedBy = "";

        [System.Xml.Serialization.XmlAttribute]
        public string ReferenceColumn = "";
        [System.Xml.Serialization.XmlAttribute]
        public string ActionColumn = "";
        /// <summary>
        /// Both actions default to CreateNew when the attribute is missing.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public ItemActionOptions ItemAction = ItemActionOptions.CreateNew;
        [System.Xml.Serialization.XmlAttribute]
        public ItemActionOptions FolderAction = ItemActionOptions.CreateNew;
        [System.Xml.Serialization.XmlAttribute]
        public string AttachmentColumn = "";
        /// <summary>
        /// Both flags default to true, so a document that omits them gets that behavior.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public bool CountAsError = true;
        [System.Xml.Serialization.XmlAttribute]
        public bool DoesContinueWithWarnings = true;

        #endregion

        #region LIST

        /// <summary>
        /// Serialized as a SharePointColumns element wrapping one SharePointColumn element per
        /// name; the initializer keeps the list non-null even when the element is absent.
        /// </summary>
        [System.Xml.Serialization.XmlArray("SharePointColumns")]
        [System.Xml.Serialization.XmlArrayItemAttribute("SharePointColumn")]
        public List<string> Columns = new List<string>();

        /// <summary>
        /// Written as an attribute despite the region name; defaults to Replace.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public FillInFieldAppendType AllowFillInSettings = FillInFieldAppendType.Replace;

        #endregion
    }
}
