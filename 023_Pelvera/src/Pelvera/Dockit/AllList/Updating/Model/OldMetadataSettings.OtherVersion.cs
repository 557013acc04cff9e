/*
 * Holds a flat set of metadata import settings that XmlSerializer reads from and writes to XML.
 * Each public field becomes an XML attribute except Columns, which becomes a nested element list.
 * Field initializers supply the values used when a document omits an attribute, because the
 * serializer constructs the object first and then overwrites only the attributes it finds.
 */
using System.Collections.Generic;
using System.Xml.Serialization;


using Pelvera.Common.Resources;
using Pelvera.Common.SPResources;
using Pelvera.Common;


using Pelvera.SharePoint;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.ExceptionManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;


using Pelvera.Windows;
using Pelvera.Controls;

using Pelvera.DocKIT.Controls;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.AllList;




namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>
    /// XmlSerializer uses the XML type name MetadataSettings in this namespace, not the class name,
    /// so the XML is matched by that name.
    /// </summary>
    [XmlType("MetadataSettings", Namespace = "http://schemas.pelvera.com/DocKIT2010/metadatasettings/"), ]
    public class OldMetadataSettings
    {

        /// <summary>
        /// Enum attributes are written as the enum member's name, and deserializing a name that the
        /// enum does not define throws rather than falling back to a default.
        /// </summary>
        [XmlAttribute()]
        public ContentTypeOptions FolderContentTypeOption;

        [XmlAttribute()]
        public ContentTypeOptions FileContentTypeOption;

        [XmlAttribute()]
        public ApproverCommentOptions FolderApproverCommentsOption;

        [XmlAttribute()]
        public ApproverCommentOptions FileApproverCommentsOption;


        /// <summary>
        /// Each Import flag is paired with the Options field after it; an absent attribute leaves
        /// the flag false.
        /// </summary>
        [XmlAttribute()]
        public bool ImportFolderCreatedDate;

        [XmlAttribute()]
        public SystemDateUpdateOptions FolderCreatedDateOptions;


        [XmlAttribute()]
        public bool ImportFolderModifiedDate;

        [XmlAttribute()]
        public SystemDateUpdateOptions FolderModifiedDateOptions;


        [XmlAttribute()]
        public bool ImportFileCreatedDate;

        [XmlAttribute()]
        public SystemDateUpdateOptions FileCreatedDateOptions;


        [XmlAttribute()]
        public bool ImportFileModifiedDate;

        [XmlAttribute()]
        public SystemDateUpdateOptions FileModifiedDateOptions;


        [XmlAttribute()]
        public bool ImportFolderCreatedBy;

        [XmlAttribute()]
        public SystemUserUpdateOptions FolderCreatedByOptions;


        [XmlAttribute()]
        public bool ImportFolderModifiedBy;

        [XmlAttribute()]
        public SystemUserUpdateOptions FolderModifiedByOptions;


        [XmlAttribute()]
        public bool ImportFileCreatedBy;

        [XmlAttribute()]
        public SystemUserUpdateOptions FileCreatedByOptions;


        [XmlAttribute()]
        public bool ImportFileModifiedBy;

        [XmlAttribute()]
        public SystemUserUpdateOptions FileModifiedByOptions;


        [XmlAttribute()]
        public bool ReferenceOption;

        [XmlAttribute()]
        public bool StandardActionOption;

        [XmlAttribute()]
        public bool MixedActionOption;

        [XmlAttribute()]
        public bool AttachmentOption;

        /// <summary>
        /// Fields with no initializer take the enum's zero value or false when the attribute is
        /// missing.
        /// </summary>
        [XmlAttribute()]
        public bool AllowSP2010ListItemLastVersionSuppressUpdate;

        /// <summary>
        /// Defaults to Both, not the enum's zero value, so older XML without this attribute still
        /// gets Both.
        /// </summary>
        [XmlAttribute()]
        public UserIDQueryType SystemUserIDQueryType = UserIDQueryType.Both;

        [XmlAttribute()]
        public FailSafeActionType SystemUserFailSafeOptions = FailSafeActionType.UseDefault;


        /// <summary>
        /// Strings start empty rather than null, so a missing attribute reads as "" and an empty
        /// value is still written out as an attribute.
        /// </summary>
        [XmlAttribute()]
        public string FolderContentType = "";

        [XmlAttribute()]
        public string FileContentType = "";

        [XmlAttribute()]
        public ContentApprovalStatusOptions FolderContentApprovalStatus = ContentApprovalStatusOptions.Default;

        [XmlAttribute()]
        public string FolderContentApprovalStatusColumnName = "";

        [XmlAttribute()]
        public string FolderContentApprovalStatusComment = "";


        [XmlAttribute()]
        public ContentApprovalStatusOptions FileContentApprovalStatus = ContentApprovalStatusOptions.Default;

        [XmlAttribute()]
        public string FileContentApprovalStatusColumnName = "";

        [XmlAttribute()]
        public string FileContentApprovalStatusComment = "";


        [XmlAttribute()]
        public string FolderCreatedDate = "";

        [XmlAttribute()]
        public string FolderModifiedDate = "";

        [XmlAttribute()]
        public string FileCreatedDate = "";

        [XmlAttribute()]
        public string FileModifiedDate = "";

        [XmlAttribute()]
        public string FolderCreatedBy = "";

        [XmlAttribute()]
        public string FolderModifiedBy = "";

        [XmlAttribute()]
        public string FileCreatedBy = "";

        [XmlAttribute()]
        public string FileModifiedBy = "";

        [XmlAttribute()]
        public string ReferenceColumn = "";

        [XmlAttribute()]
        public string ActionColumn = "";

        /// <summary>
        /// Both actions default to CreateNew whenever the attribute is absent.
        /// </summary>
        [XmlAttribute()]
        public ItemActionOptions ItemAction = ItemActionOptions.CreateNew;

        [XmlAttribute()]
        public ItemActionOptions FolderAction = ItemActionOptions.CreateNew;

        [XmlAttribute()]
        public string AttachmentColumn = "";

        /// <summary>
        /// Unlike the other bool fields, these two default to true, so omitting them turns them on.
        /// </summary>
        [XmlAttribute()]
        public bool CountAsError = true;

        [XmlAttribute()]
        public bool DoesContinueWithWarnings = true;

        /// <summary>
        /// Serialized as a SharePointColumns element with one SharePointColumn child per string; on
        /// reading, items are added to the list this initializer creates.
        /// </summary>
        [XmlArray("SharePointColumns")]
        [XmlArrayItem("SharePointColumn")]
        public List<string> Columns = new List<string>();

        /// <summary>
        /// Absent from the XML, this falls back to InsertSimpleLink.
        /// </summary>
        [XmlAttribute()]
        public FillInFieldAppendType AllowFillInSettings = FillInFieldAppendType.InsertSimpleLink;
    }
}
