// The export package's field description and its constants (missing from the first commit), written from
// LibraryMetadataColumn, which maps a package field to the property it is stored under. SharePoint's own fields carry their
// SharePoint internal names; the document-management fields and the package property names are not in the first commit and
// carry their own names.
using System;
using System.Xml;

namespace Pelvera.XPlica.Exporting.PackageManager
{
    /// <summary>The type of a package field, as far as the engine tells types apart.</summary>
    public enum DataType
    {
        String,
        UserMulti,
        LookupMulti
    }

    /// <summary>A field of an exported package, read from its SharePoint Field element.</summary>
    public class PackageField
    {
        private readonly XmlElement schema;

        public PackageField(XmlElement fieldSchema)
        {
            schema = fieldSchema;
        }

        public string GetPackageFieldDisplayName() { return schema.GetAttribute("DisplayName"); }

        public string GetFieldInternalName() { return schema.GetAttribute("Name"); }

        public string GetPackageFieldSource() { return schema.GetAttribute("SourceID"); }

        public string GetFieldGroup() { return schema.GetAttribute("Group"); }

        public string GetFieldType() { return schema.GetAttribute("Type"); }

        public bool GetFieldIsCalculated() { return GetFieldType() == "Calculated"; }

        public DataType GetFieldTypeAs()
        {
            DataType type;
            return Enum.TryParse(GetFieldType(), out type) ? type : DataType.String;
        }
    }

    /// <summary>Internal names of the fields that the engine treats on their own.</summary>
    public static class CAML
    {
        public const string Author = "Author";
        public const string Author1 = "Created_x0020_By";
        public const string ContentType = "ContentType";
        public const string Created = "Created";
        public const string Created1 = "Created_x0020_Date";
        public const string Editor = "Editor";
        public const string Editor1 = "Modified_x0020_By";
        public const string Modified = "Modified";
        public const string Modified1 = "Last_x0020_Modified";
        public const string ID = "ID";
        public const string Title = "Title";
        public const string IsCurrentVersion = "_IsCurrentVersion";
        public const string SharedWith = "SharedWithUsers";
        public const string PublishingPageContent = "PublishingPageContent";
        public const string PublishingPageLayout = "PublishingPageLayout";
        public const string PublishingRollupImage = "PublishingRollupImage";
        public const string FieldSource = "http://schemas.microsoft.com/sharepoint/v3";
        public const string FieldGroup = "_Hidden";
        public const string DMSApprovedBy = "DMSApprovedBy";
        public const string DMSAuthorProperty = "DMSAuthorProperty";
        public const string DMSChangedPerson = "DMSChangedPerson";
        public const string DMSContainerIDProperty = "DMSContainerIDProperty";
        public const string DMSContentOwner = "DMSContentOwner";
        public const string DMSDeliveryBinderProperty = "DMSDeliveryBinderProperty";
        public const string DMSDispositionApproved = "DMSDispositionApproved";
        public const string DMSDocumentIDProperty = "DMSDocumentIDProperty";
        public const string DMSDocumentType = "DMSDocumentType";
        public const string DMSEffectiveDateProperty = "DMSEffectiveDateProperty";
        public const string DMSExpirationDateProperty = "DMSExpirationDateProperty";
        public const string DMSHTMLTemplateUrl = "DMSHTMLTemplateUrl";
        public const string DMSImplementationDateProperty = "DMSImplementationDateProperty";
        public const string DMSModifiedColumnName = "DMSModifiedColumnName";
        public const string DMSOriginalAuthorProperty = "DMSOriginalAuthorProperty";
        public const string DMSOriginatingAreaProperty = "DMSOriginatingAreaProperty";
        public const string DMSOriginatorProperty = "DMSOriginatorProperty";
        public const string DMSSourceProperty = "DMSSourceProperty";
        public const string DispositionApprovedBy = "DispositionApprovedBy";
    }

    /// <summary>Names of the package properties that fields are stored under.</summary>
    public static class Constants
    {
        public const string ApprovedBy = "ApprovedBy";
        public const string Author = "Author";
        public const string BusinessUnitCode = "BusinessUnitCode";
        public const string ContentType = "ContentType";
        public const string Created = "Created";
        public const string DestinationType = "DestinationType";
        public const string DisappearedDate = "DisappearedDate";
        public const string DocumentOwner = "DocumentOwner";
        public const string Editor = "Editor";
        public const string ID = "ID";
        public const string InternationalBusinessUnit = "InternationalBusinessUnit";
        public const string IsCurrentVersion = "IsCurrentVersion";
        public const string LastModifiedPerson = "LastModifiedPerson";
        public const string Modified = "Modified";
        public const string PageContent = "PageContent";
        public const string PageImage = "PageImage";
        public const string PageLayout = "PageLayout";
        public const string SharedWith = "SharedWith";
        public const string Source = "Source";
        public const string Title = "Title";
        public const string UpdateType = "UpdateType";
    }
}
