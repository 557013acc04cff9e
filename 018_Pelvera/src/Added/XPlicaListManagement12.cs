// Data types of the client proxy XPlicaListManagement12 of the program's own server service (part 036,
// SPMetadataUpdaterService): the proxy the engine's files name is not in the first commit; its types are the service's
// data contracts, the same XML types on the wire.
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.XPlicaListManagement12
{
    [Serializable]
    [XmlType(TypeName = "SPMetadataUpdateDetails",
         Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class SPMetadataUpdateDetails
    {
        [XmlElement]
        public SPMetadataUpdateType UpdateType;
        [XmlElement]
        public SPSystemDateUpdateType SystemDateUpdateType;
        [XmlElement]
        public SPSystemUserUpdateType SystemUserUpdateType;
        [XmlElement]
        public SPContentApprovalStatusType ApprovalStatusType;
        [XmlAttribute]
        public System.DateTime Created;
        [XmlAttribute]
        public System.DateTime Modified;
        [XmlAttribute]
        public System.String CreatedBy;
        [XmlAttribute]
        public System.String ModifiedBy;
        [XmlAttribute]
        public System.DateTime DiscussionLastUpdated;
        [XmlAttribute]
        public System.String Comment;
        [XmlAttribute]
        public System.Boolean IsFolder;
        [XmlAttribute]
        public System.Boolean SuppressVersion;
        [XmlAttribute]
        public System.Boolean AllowUnsafeUpdates;
        [XmlAttribute]
        public System.Boolean IsFilePublishNeeded;
        [XmlAttribute]
        public SPSystemDateTimeKind CreatedKind = SPSystemDateTimeKind.Utc;
        [XmlAttribute]
        public SPSystemDateTimeKind ModifiedKind = SPSystemDateTimeKind.Utc;
        [XmlAttribute]
        public SPSystemDateTimeKind DiscussionLastUpdatedKind = SPSystemDateTimeKind.Utc;
    }

    [Serializable]
    [XmlType(TypeName = "ListCreationDetails",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class ListCreationDetails
    {
        [XmlAttribute]
        public System.String Description;
        [XmlAttribute]
        public int TemplateID;
        [XmlAttribute]
        public System.Boolean QuickLaunch;
        [XmlAttribute]
        public System.String TemplateFeatureID;
        [XmlAttribute]
        public System.String ListUrl;
        [XmlAttribute]
        public System.Boolean ShowUser;
        [XmlAttribute]
        public System.Boolean AllowMultiResponses;
        [XmlAttribute]
        public System.Boolean EnablePeopleSelector;
        [XmlAttribute]
        public System.Boolean EnableVersioning;
        [XmlAttribute]
        public System.Boolean RequireModeration;
        [XmlAttribute]
        public System.Boolean EnableMinorVersion;
        [XmlAttribute]
        public System.Boolean ForceCheckout;
        [XmlAttribute]
        public System.Boolean EnableContentTypes;
        [XmlAttribute]
        public System.Boolean EnableFolderCreation;
        [XmlAttribute]
        public System.String ExternalDataSourceName;
        [XmlAttribute]
        public System.Boolean ExcludeFromOfflineClient;
        [XmlAttribute]
        public System.Int32 DraftVersionVisibility;
        [XmlAttribute]
        public System.Int32 MajorVersionLimit;
        [XmlAttribute]
        public System.Int32 DraftMajorVersionsLimit;
        [XmlAttribute]
        public System.String DocumentTemplateID;
    }

    [Serializable]
    [XmlType(TypeName = "WorkflowDetails",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class WorkflowDetails
    {
        public AssociationType Type;
        public System.String Name = String.Empty;
        public System.Boolean AllowManual;
        public System.String AssociationData = string.Empty;
        public System.String BaseTemplateName = string.Empty;
        public System.Guid TemplateId;
        public System.Boolean AutoCleanUpDays;
        public System.Boolean AutoStartChange;
        public System.Boolean AutoStartCreate;
        public System.String Description;
        public System.Boolean Enabled;
        public System.Boolean GloballyEnabled;
        public System.String HistoryListTitle;
        public System.String HistoryListDescription;
        public System.String TaskListTitle;
        public System.String TaskListDescription;
        public System.Boolean StatusColumn;
        public String AssociatedListName;
        public string ContentTypeName;
    }

    public class ColumnDetails
    {
        public XmlElement FieldSchema;
        public string DefaultView;
        public string ContentType;

        public ColumnDetails()
        {
        }

        public ColumnDetails(XmlElement fieldSchema, string addToDefaultView, string addToContentType)
        {
            FieldSchema = fieldSchema;
            DefaultView = addToDefaultView;
            ContentType = addToContentType;
        }
    }

    [Serializable]
    [XmlType(TypeName = "SiteCreationDetails",
    Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class SiteCreationDetails
    {
        [XmlAttribute]
        public string SiteName;
        [XmlAttribute]
        public string SiteUrl;
        [XmlAttribute]
        public string SiteDescription;
        [XmlAttribute]
        public bool QuickLaunchEnabled;
        [XmlAttribute]
        public bool AddToTopParentNav;
        [XmlAttribute]
        public bool UseParentTopNav;
        [XmlAttribute]
        public string Template;
        [XmlAttribute]
        public int Language;
        [XmlAttribute]
        public bool UniquePermissions;
    }

    [Serializable]
    [XmlType(TypeName = "SPGlobalAudience",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class SPGlobalAudience
    {
        [XmlElement]
        public string AudienceName;
        [XmlElement]
        public string AudienceID;
        public SPGlobalAudience()
        {
        }
        internal SPGlobalAudience(string audienceName, string audienceID)
        {
            AudienceName = audienceName;
            AudienceID = audienceID;
        }
    }

    [Serializable]
    [XmlType(TypeName = "RoleAssignment",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class RoleAssignment
    {
        [XmlElement]
        public string MemberId;
        [XmlElement]
        public string RoleBindings;

        public RoleAssignment()
        {
        }

        internal RoleAssignment(string memberid, string rolebindings)
        {
            MemberId = memberid;
            RoleBindings = rolebindings;
        }
    }

    // A business data (BDC) record the service finds for a field (the engines' GetPropertyID callers read these three).
    [Serializable]
    [XmlType(TypeName = "LobSystemDetails",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class LobSystemDetails
    {
        [XmlElement]
        public string PropertyFieldName;
        [XmlElement]
        public string PropertyFieldKey;
        [XmlElement]
        public string EncodedPropertyFieldKey;
        // The record's secondary fields and values (036's SecondaryBdcValues; .BusinessDataValues sets each on the matching BDC field).
        [XmlArray("SecondaryBdcValues"), XmlArrayItem("BdcValue")]
        public System.Collections.Generic.List<SecondaryBdcDetails> SecondaryBdcValues = new System.Collections.Generic.List<SecondaryBdcDetails>();
    }

    // A secondary field of a business data record and its value, as the 036 service returns them.
    [Serializable]
    [XmlType(TypeName = "SecondaryBdcDetails",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class SecondaryBdcDetails
    {
        [XmlElement]
        public string SecondaryBdcFieldName;
        [XmlElement]
        public string SecondaryBdcFieldValue;
    }

    [Serializable]
    [XmlType(TypeName = "AssociationType",
    Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public enum AssociationType
    {
        Site = 1,
        List = 2,
        SiteContentType = 3,
        ListContentType = 4
    }

    [Serializable]
    [XmlType(TypeName = "ConflictType",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public enum ConflictType
    {
        Skip = 1,
        Merge = 2,
        Replace = 3
    }

    [Serializable]
    [XmlType(TypeName = "SPContentApprovalStatusType",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public enum SPContentApprovalStatusType
    {
        [XmlEnum(Name = "Approved")]
        Approved,
        [XmlEnum(Name = "Denied")]
        Denied,
        [XmlEnum(Name = "Pending")]
        Pending,
        [XmlEnum(Name = "Draft")]
        Draft,
        [XmlEnum(Name = "Scheduled")]
        Scheduled,
        // No status to set: the runner (.PersistSystemData) leaves the item's status as the library gives it. The service is never sent it.
        [XmlIgnore]
        NoStatus,
        // The names 023's list updater engine (TaskRunnerCore) gives these statuses; never sent under these names.
        [XmlIgnore] Rejected = Denied,
        [XmlIgnore] None = NoStatus,
        [XmlIgnore] Undefined = NoStatus,
        [XmlIgnore] NotAvailable = NoStatus,
        [XmlIgnore] Fixed = Approved,
        [XmlIgnore] Submitted = Pending
    }

    [Serializable]
    [XmlType(TypeName = "SPMetadataUpdateType",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    [FlagsAttribute]

    public enum SPMetadataUpdateType
    {
        [XmlEnum(Name = "UpdateNone")]
        UpdateNone = 1,
        [XmlEnum(Name = "UpdateSystemDates")]
        UpdateSystemDates = 2,
        [XmlEnum(Name = "UpdateSystemUsers")]
        UpdateSystemUsers = 4,
        [XmlEnum(Name = "PersistSystemUsers")]
        PersistSystemUsers = 8,
        [XmlEnum(Name = "UpdateApprovalStatus")]
        UpdateApprovalStatus = 16,
        // The names 023's list updater engine (TaskRunnerCore) sets these flags by; never sent under these names.
        [XmlIgnore] None = UpdateNone,
        [XmlIgnore] DoNotIncludeSyetemField = UpdateNone,
        [XmlIgnore] Date = UpdateSystemDates,
        [XmlIgnore] AuthorAndEditor = UpdateSystemUsers,
        [XmlIgnore] ApprovalStatus = UpdateApprovalStatus
    }



    [Serializable]
    [XmlType(TypeName = "SPSystemDateTimeKind",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public enum SPSystemDateTimeKind
    {
        [XmlEnum(Name = "Unspecified")]
        Unspecified,
        [XmlEnum(Name = "Utc")]
        Utc,
        [XmlEnum(Name = "Local")]
        Local,
        [XmlEnum(Name = "ListItem")]
        ListItem
    }

    [Serializable]
    [XmlType(TypeName = "SPSystemDateUpdateType",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    [FlagsAttribute]

    public enum SPSystemDateUpdateType
    {
        [XmlEnum(Name = "UpdateCreated")]
        UpdateCreated = 1,
        [XmlEnum(Name = "UpdateLastModified")]
        UpdateLastModified = 2,
        [XmlEnum(Name = "DiscussionLastUpdated")]
        DiscussionLastUpdated = 4,
        // The names 023's list updater engine (TaskRunnerCore) sets these flags by.
        [XmlIgnore] Created = UpdateCreated,
        [XmlIgnore] Modified = UpdateLastModified
    }

    [Serializable]
    [XmlType(TypeName = "SPSystemUserUpdateType",
        Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    [FlagsAttribute]

    public enum SPSystemUserUpdateType
    {
        [XmlEnum(Name = "UpdateCreatedBy")]
        UpdateCreatedBy = 1,
        [XmlEnum(Name = "UpdateLastModifiedBy")]
        UpdateLastModifiedBy = 2,
        // The names 023's list updater engine (TaskRunnerCore) sets these flags by.
        [XmlIgnore] Created = UpdateCreatedBy,
        [XmlIgnore] Modified = UpdateLastModifiedBy,
        [XmlIgnore] CreatedAndModified = UpdateCreatedBy | UpdateLastModifiedBy
    }
}
